'Stand-in for Internet Explorer's automation interop (SHDocVw), which is not on this machine.
'No browser opens: each call the window receives is written to the console.
Public Class InternetExplorer

    Private m_AddressBar As Boolean
    Private m_Visible As Boolean

    Public Property AddressBar As Boolean
        Get
            Return m_AddressBar
        End Get
        Set(value As Boolean)
            m_AddressBar = value
            Console.WriteLine("InternetExplorer.AddressBar = " & value)
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return m_Visible
        End Get
        Set(value As Boolean)
            m_Visible = value
            Console.WriteLine("InternetExplorer.Visible = " & value)
        End Set
    End Property

    Public Sub Navigate(URL As String, Optional ByRef Flags As Object = Nothing, Optional ByRef TargetFrameName As Object = Nothing,
                        Optional ByRef PostData As Object = Nothing, Optional ByRef Headers As Object = Nothing)
        Console.WriteLine("InternetExplorer.Navigate URL: " & URL)
        If PostData IsNot Nothing Then Console.WriteLine("InternetExplorer.Navigate PostData: " & System.Text.Encoding.ASCII.GetString(PostData))
        Console.WriteLine("InternetExplorer.Navigate Headers: " & Headers)
    End Sub

    Public Sub PutProperty([Property] As String, vtValue As Object)
        Console.WriteLine("InternetExplorer.PutProperty " & [Property] & " = " & vtValue)
    End Sub

End Class

Public Class ShellWindows

    'There are no shell windows here.
    Public ReadOnly Property Count As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Item gives Nothing for every index in this stub, where the real ShellWindows returns the
    ''' open window at that index.
    ''' </summary>
    Public Function Item(Optional index As Object = Nothing) As Object
        Return Nothing
    End Function

End Class
