Imports System.IO
Imports System.Data.SqlClient
Imports SHDocVw

Module Coldstart

    ''' <summary>
    ''' Each edk_ field is filled by Parse_Commandline from one switch (/u, /p, /f, /d, /t, /b, /g,
    ''' /a). It stays Nothing when its switch is absent, and VB's &amp; then treats Nothing as an
    ''' empty string when the field is built into the launcher command or the post data.
    ''' </summary>
    Private edk_User As String
    Private edk_Password As String
    Private edk_DocID As String
    Private edk_Folder As String
    Private edk_Datum As String
    Private edk_Auftragnr As String
    Private edk_Dokumenttyp As String
    Private edk_Belegart As String

    ''' <summary>
    ''' Both are taken from the first row that dbo.sp_Migration_ODWEK returns. str_URL becomes the
    ''' browser's navigation target, and cold_Server becomes the value of the _server form field.
    ''' </summary>
    Private str_URL As String
	Private cold_Server As String

    ''' <summary>
    ''' Holds the pieces of the joined command line after it is split at every "/" character.
    ''' </summary>
    Private arr_Args() As String

    ''' <summary>
    ''' This is the browser automation object created in Start_ODWEK. The Finally block there drops
    ''' the reference without calling Quit.
    ''' </summary>
    Private g_oIE As SHDocVw.InternetExplorer

    ''' <summary>
    ''' This is the exit code that Main passes to Environment.Exit. It starts at 0, and only a
    ''' failed DDE launch sets it to 1. Every other failure ends the process directly with
    ''' Environment.Exit(1).
    ''' </summary>
    Private ErrCD As Integer

    ''' <summary>
    ''' First read from applikation_odwek, where "DDE" in any letter case selects the external
    ''' launcher and any other value selects the browser POST. Each Select branch later overwrites
    ''' it from the stored-procedure row, after the choice has already been made.
    ''' </summary>
    Private viewmode As String

    ''' <summary>
    ''' coldGui and coldSystem are read from the applikation table and handed to coldstrtold.exe as
    ''' its /e and /S arguments.
    ''' </summary>
    Private coldGui As String
    Private coldSystem As String

	''' <summary>
	''' Only its scoDBConnection value is used here, as the connection string for each new
	''' SqlConnection.
	''' </summary>
	Dim Conn As New DB_Connection
    ''' <summary>
    ''' This is the folder of the entry assembly. The DDE path expects coldstrtold.exe to sit in
    ''' this same folder.
    ''' </summary>
    Dim appPath As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly.Location)


    ''' <summary>
    ''' The SHDocVw InternetExplorer and ShellWindows COM objects are created on this thread, so it
    ''' runs as a single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Sub Main(ByVal CmdArgs() As String)

        ErrCD = 0

        ' Parsing must come first because Start_ODWEK builds both the launcher command and the
        ' post data from the edk_ fields set here.
        Parse_Commandline(CmdArgs)
        Start_ODWEK()

        ' Reaching this line gives 0 after a browser launch or a successful DDE launch, and 1
        ' after a failed DDE launch.
        Environment.Exit(ErrCD)

    End Sub

    ''' <summary>
    ''' Shows one message box per entry in ShellWindows, then opens a visible browser window with no
    ''' address bar and sets its LocationName property.
    ''' </summary>
    Sub test()
        Dim win As ShellWindows
        Dim i, n As Integer

        win = New ShellWindows
        n = win.Count
        For i = 0 To n - 1
            MsgBox(win.Item(i).ToString)
        Next

        g_oIE = New SHDocVw.InternetExplorer
        g_oIE.AddressBar = False
        g_oIE.Navigate("http://www.portal.example", win)
        g_oIE.PutProperty("LocationName", "Hallo")
        g_oIE.Visible = True

    End Sub

    ''' <summary>
    ''' Reads the view mode and launcher settings from the database, then takes one of two routes.
    ''' In DDE mode it starts coldstrtold.exe hidden and returns. Otherwise it asks a stored
    ''' procedure for URL, server and folder, builds a form-encoded body and posts it from a new
    ''' browser window.
    ''' </summary>
    Private Sub Start_ODWEK()
        Dim data_retrieve, viewmode_retrieve As Data.DataTable
        Dim cmd_viewmode As SqlCommand
        Dim da_data_retrieve, da_viewmode_retrieve As SqlDataAdapter
        Dim dr As System.Data.DataTable
        Dim cmd_retrieve As System.Data.SqlClient.SqlCommand
        Dim da_retrieve As SqlDataAdapter
        Dim post_data As String
        Dim ie_head As Object
        Dim ie_post As Object
        Dim returnValue As Integer
        Dim post_function As String
        Dim post_separator As String
        Dim post_user As String
        Dim post_password As String
        Dim post_logoff As String
        Dim post_server As String
        Dim post_folder As String

        Dim post_buf() As Byte

        Try
            cmd_viewmode = New SqlCommand
            ' Rows(0) below throws when the table is empty. The Catch then prints the message and
            ' ends the process with code 1.
            cmd_viewmode.CommandText = "Select viewmode from applikation_odwek" 'Viewmode ist die URL (z.B. Host Open, ODWLOOK o.ä.)
            cmd_viewmode.CommandType = CommandType.Text
            viewmode_retrieve = New DataTable

            da_viewmode_retrieve = New SqlDataAdapter(cmd_viewmode)
            cmd_viewmode.Connection = New SqlConnection(Conn.scoDBConnection)
            ' Fill opens the still-closed connection itself and closes it again afterwards.
            da_viewmode_retrieve.Fill(viewmode_retrieve)
            viewmode = viewmode_retrieve.Rows(0).Item("viewmode")


            da_viewmode_retrieve = Nothing
            data_retrieve = Nothing


            ' The mere presence of the folder c:\os switches the settings row from Applikationsnr
            ' 1 to Applikationsnr 2.
            If FolderExist("c:\os") Then
                cmd_viewmode.CommandText = "Select coldgui, coldsystem from applikation where Applikationsnr = 2" 'Coldgui und Coldsystem aus der Datenbank holen
            Else
                cmd_viewmode.CommandText = "Select coldgui, coldsystem from applikation where Applikationsnr = 1" 'Coldgui und Coldsystem aus der Datenbank holen
            End If
            cmd_viewmode.CommandType = CommandType.Text
            data_retrieve = New DataTable

            ' The same command object, and therefore the same connection, is reused with the new
            ' query text.
            da_data_retrieve = New SqlDataAdapter(cmd_viewmode)
            da_data_retrieve.Fill(data_retrieve)
            coldGui = data_retrieve.Rows(0).Item("coldgui")
            coldSystem = data_retrieve.Rows(0).Item("coldsystem")

            cmd_viewmode.Connection.Close()
            da_data_retrieve = Nothing
            cmd_viewmode = Nothing
            data_retrieve = Nothing
        Catch ex As Exception
            Console.WriteLine("Fehler beim Einlesen der Programmparameter von der Datenbank")
            Console.WriteLine("Error: " + ex.Message)
            Environment.Exit(1)
        End Try

        '-----------------------------------------------------------------------------------------------------
        'Starten des DDE-ODWEK
        '-----------------------------------------------------------------------------------------------------


        If UCase(viewmode) = "DDE" Then



            Try


                ' This match is exact and untrimmed, unlike the later Select, which applies
                ' UCase(Trim()). For example, /b host lands in Case Else here and omits /b
                ' entirely.
                Select Case edk_Belegart
                    Case "HOST"
                        returnValue = Shell(appPath & "\coldstrtold.exe /e " & coldGui & " /S " & coldSystem & " /U " & edk_User & " /P " & edk_Password & " /f " & edk_Folder & " /d " & edk_DocID & " /t " & edk_Datum & " /b HOST", AppWinStyle.Hide)
                    Case "UVM"
                        ' UVM and ZV additionally pass /a and /g. HOST and the default case send
                        ' neither.
                        returnValue = Shell(appPath & "\coldstrtold.exe /e " & coldGui & " /S " & coldSystem & " /U " & edk_User & " /P " & edk_Password & " /f " & edk_Folder & " /d " & edk_DocID & " /t " & edk_Datum & " /b UVM /a " & Trim(edk_Auftragnr) & " /g " & Trim(edk_Dokumenttyp), AppWinStyle.Hide)
                    Case "ZV"
                        returnValue = Shell(appPath & "\coldstrtold.exe /e " & coldGui & " /S " & coldSystem & " /U " & edk_User & " /P " & edk_Password & " /f " & edk_Folder & " /d " & edk_DocID & " /t " & edk_Datum & " /b ZV /a " & Trim(edk_Auftragnr) & " /g " & Trim(edk_Dokumenttyp), AppWinStyle.Hide)
                    Case Else
                        returnValue = Shell(appPath & "\coldstrtold.exe /e " & coldGui & " /S " & coldSystem & " /U " & edk_User & " /P " & edk_Password & " /f " & edk_Folder & " /d " & edk_DocID & " /t " & edk_Datum, AppWinStyle.Hide)
                End Select
            Catch ex As Exception
                Console.WriteLine("DDE Version Error: " + ex.Message)
                ' Main later passes this 1 to Environment.Exit.
                ErrCD = 1
            End Try


            ' Returning here skips the stored procedure and the browser entirely.
            Exit Sub
        End If

        '-----------------------------------------------------------------------------------------------------
        'ENDE Starten des DDE-ODWEK 
        'Bei anderem Viewmode weiterfahren
        '-----------------------------------------------------------------------------------------------------

        Try


            ' da_retrieve is bound to this command before its text and parameters are set. Fill,
            ' called later in each branch, sends whatever the branch has added by then.
            cmd_retrieve = New SqlCommand
            dr = New DataTable

            da_retrieve = New SqlDataAdapter(cmd_retrieve)


            cmd_retrieve.CommandText = "dbo.sp_Migration_ODWEK"
            cmd_retrieve.CommandType = CommandType.StoredProcedure
            cmd_retrieve.Connection = New SqlConnection(Conn.scoDBConnection)

            ' This gives the buffer one element, so it is never empty even when PackBytes leaves
            ' early on empty text.
            ReDim post_buf(0)

            post_separator = "&"
            post_function = "_function=retrieve"
            ' Only the user and password values are URL-encoded; for example, a user "a b" becomes
            ' "_user=a+b". Every other value is appended as it stands.
            post_user = "_user=" & System.Net.WebUtility.UrlEncode(edk_User)
            post_password = "_password=" & System.Net.WebUtility.UrlEncode(edk_Password)
            post_logoff = "_logoff=1"
            ' This stays empty until a branch fills it from the server column.
            post_server = ""


            '----------------------------------------------------------------------------------------------------------
            'Aufteilung der Parameter, je nach Belegart
            'In diesem Abschnit werden alle benötigten Informationen, die die Belegart betreffend benötigt werden. 
            '----------------------------------------------------------------------------------------------------------


            Select Case UCase(Trim(edk_Belegart))

                '----------------------------------------------------------------------------------------------------------
                'Unterscheidung Canada Host Open
                '----------------------------------------------------------------------------------------------------------

                Case "HOST"

                    ' The constructor arguments are name, type, size, Input direction, nullable,
                    ' precision 10, scale 0, no source column, proposed row version and value.
                    ' Across all the parameters only the name, type and value vary.
                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Belegart", SqlDbType.VarChar, _
                    255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, UCase(Trim(edk_Belegart))))


                    ' The DateTime parameter is given a fixed text value. That text is converted
                    ' to a date when the procedure runs, not taken from the command line.
                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Datum", SqlDbType.DateTime, _
                                        8, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "01.01.2008"))

                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@DokumentID", SqlDbType.VarChar, _
                                        255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_DocID))

                    da_retrieve.Fill(dr)
                    ' The columns URL, server and viewmode must exist in the first row. An empty
                    ' result throws, and the Catch ends the process with code 1.
                    str_URL = dr.Rows(0).Item("URL")
                    cold_Server = dr.Rows(0).Item("server")
                    viewmode = dr.Rows(0).Item("viewmode")
                    post_server = "_server=" + cold_Server

                    ' The body always opens in the same order. For server S, user U and password P
                    ' it reads "_function=retrieve&_logoff=1&_server=S&_user=U&_password=P".
                    post_data = post_function & post_separator & post_logoff & post_separator & post_server & post_separator & post_user & post_separator & post_password

                    post_folder = "_folder=" + dr.Rows(0).Item("HOST")

                    ' For exactly one folder name, the document id field is labelled
                    ' Dokumenten-Id. Every other HOST folder gets Dokument-Id.
                    If post_folder = "_folder=WELVITIX Kundenoutput ab 01.08.2008" Then
                        post_data = post_data & post_separator & "Dokumenten-Id=" & edk_DocID & post_separator & _
                            post_folder & post_separator & _
                            "Erstellung od. Valuta Datum=" & edk_Datum & post_separator & _
                            "Erstellung od. Valuta Datum2=" & edk_Datum
                    Else
                        post_data = post_data & post_separator & "Dokument-Id=" & edk_DocID & post_separator & _
                            post_folder & post_separator & _
                            "Erstellung od. Valuta Datum=" & edk_Datum & post_separator & _
                            "Erstellung od. Valuta Datum2=" & edk_Datum
                    End If

                    '----------------------------------------------------------------------------------------------------------
                    'Unterscheidung von Bewegungsdaten 
                    '----------------------------------------------------------------------------------------------------------

                Case "UVM"


                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Belegart", SqlDbType.VarChar, _
                                                255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, UCase(Trim(edk_Belegart))))


                    ' Here the date comes from /t. Text that cannot be converted to DateTime makes
                    ' Fill throw, which ends the process with code 1.
                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Datum", SqlDbType.DateTime, _
                                        8, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_Datum))


                    da_retrieve.Fill(dr)
                    str_URL = dr.Rows(0).Item("URL")
                    cold_Server = dr.Rows(0).Item("server")
                    viewmode = dr.Rows(0).Item("viewmode")
                    post_server = "_server=" + cold_Server

                    post_data = post_function & post_separator & post_logoff & post_separator & post_server & post_separator & post_user & post_separator & post_password

                    ' Each branch reads its folder from a different column: HOST, UVM, ZV or
                    ' EDOKAFolder.
                    post_folder = "_folder=" + dr.Rows(0).Item("UVM")

                    ' The same /t value is sent under both the plain and the "2" field name, so
                    ' both fields get one identical date.
                    post_data = post_data & post_separator & "Auftrag-Nr.=" & edk_Auftragnr & post_separator & _
                                            "Dokumenttyp=" & edk_Dokumenttyp & post_separator & _
                                            post_folder & post_separator & _
                                            "Dokument-ID=" & edk_DocID & post_separator & _
                                            "Erfassungsdatum=" & edk_Datum & post_separator & _
                                            "Erfassungsdatum2=" & edk_Datum

                    '----------------------------------------------------------------------------------------------------------
                    'Unterscheidung von Zins-Verkehrs-Daten 
                    '----------------------------------------------------------------------------------------------------------
                Case "ZV"


                    ' ZV sends six parameters: Belegart, Datum, DokumentID, and three ZV numbers
                    ' taken from /g, /d and /a.
                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Belegart", SqlDbType.VarChar, _
                                                255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, UCase(Trim(edk_Belegart))))


                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Datum", SqlDbType.DateTime, _
                                        8, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_Datum))

                    'For ZV-Daten keine DokumentenID verfügbar.

                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@DokumentID", SqlDbType.VarChar, _
                                        255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "''"))


                    ' @ZVnrdot receives the /g value, @ZVnrdoc the /d value and @ZVnrauf the /a
                    ' value.
                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@ZVnrdot", SqlDbType.VarChar, _
                                        255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_Dokumenttyp))

                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@ZVnrdoc", SqlDbType.VarChar, _
                                        255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_DocID))


                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@ZVnrauf", SqlDbType.VarChar, _
                                        255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_Auftragnr))


                    da_retrieve.Fill(dr)
                    str_URL = dr.Rows(0).Item("URL")
                    cold_Server = dr.Rows(0).Item("server")
                    viewmode = dr.Rows(0).Item("viewmode")
                    post_server = "_server=" + cold_Server

                    post_data = post_function & post_separator & post_logoff & post_separator & post_server & post_separator & post_user & post_separator & post_password

                    post_folder = "_folder=" + dr.Rows(0).Item("ZV")

                    ' The /d value is posted under the Paginator field name, and this branch posts
                    ' no date field.
                    post_data = post_data & post_separator & "Auftrag-Nr.=" & edk_Auftragnr & post_separator & _
                                            "Dokumenttyp=" & edk_Dokumenttyp & post_separator & _
                                            post_folder & post_separator & _
                                            "Paginator=" & edk_DocID

                    '----------------------------------------------------------------------------------------------------------
                    'Unterscheidung von Archivdaten, die in den EDOKA-Hallen im WWW zur Verfügung gestellt werden
                    'Auf die Antrags- und Belegarten ist kaum Rücksicht genommen.
                    '----------------------------------------------------------------------------------------------------------

                Case Else 'Nichts von Oben, dann normale Info aus DB holen
                    ' Any other Belegart, including a missing /b, is sent to the procedure as
                    ' "EDOKA" with only the document id.
                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@Belegart", SqlDbType.VarChar, _
                                    255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "EDOKA"))

                    cmd_retrieve.Parameters.Add(New Data.SqlClient.SqlParameter("@DokumentID", SqlDbType.VarChar, _
                                        255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, edk_DocID))

                    da_retrieve.Fill(dr)
                    str_URL = dr.Rows(0).Item("URL")
                    cold_Server = dr.Rows(0).Item("server")
                    viewmode = dr.Rows(0).Item("viewmode")
                    post_server = "_server=" + cold_Server

                    post_data = post_function & post_separator & post_logoff & post_separator & post_server & post_separator & post_user & post_separator & post_password

                    ' The archive date fields below repeat the /t value, in the same way as the
                    ' other branches.
                    post_folder = "_folder=" + dr.Rows(0).Item("EDOKAFolder")

                    post_data = post_data & post_separator & "Dokument-Id=" & edk_DocID & post_separator & _
                                            post_folder & post_separator & _
                                            "Archiv-Datum=" & edk_Datum & post_separator & _
                                            "Archiv-Datum2=" & edk_Datum


            End Select

            ' Fill has already closed this connection, so the call changes nothing.
            cmd_retrieve.Connection.Close()

            da_retrieve.Dispose()
            da_retrieve = Nothing
            cmd_retrieve.Dispose()
            cmd_retrieve = Nothing
            dr.Dispose()
            dr = Nothing

            ' The message box is modal, so the browser does not open until the user dismisses it.
            MsgBox(post_data)


            ' PackBytes turns each space into "+" and writes one byte per character into post_buf.
            PackBytes(post_buf, post_data)

            ie_post = post_buf

            ' This line replaces ie_post with the ASCII bytes of post_data, so spaces stay spaces.
            ' Encoding.ASCII turns any character above 127 into "?".
            ie_post = System.Text.Encoding.ASCII.GetBytes(post_data)

            ' The form-encoded content type is what lets the server read the body as name=value
            ' pairs. Each header line ends in CR LF.
            ie_head = "Content-Type: application/x-www-form-urlencoded" & vbCrLf & _
                        "Cache-Control: no-cache" & vbCrLf

            g_oIE = New SHDocVw.InternetExplorer
            g_oIE.AddressBar = False
            g_oIE.Visible = True
            ' Passing PostData makes Navigate send a POST. The empty Flags and TargetFrameName
            ' arguments leave the page in this same window.
            g_oIE.Navigate(str_URL, , , ie_post, ie_head)

            ' Exit Try still runs the Finally block.
            Exit Try
        Catch ex As Exception
            Console.WriteLine("Fehler beim öffnen des Internet Explorers")
            Console.WriteLine("Error: " + ex.Message)
            Environment.Exit(1)

        Finally
            ' Dropping the reference does not call Quit, so the visible window stays with the
            ' user.
            g_oIE = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Copies the text one character per byte into out_ByteArray, with each space replaced by "+".
    ''' </summary>
    Private Sub PackBytes(ByRef out_ByteArray() As Byte, ByVal in_PostData As String)

        Dim i As Integer
        Dim ch As String
        Dim size As Object
        Try
            ' For "a b", size is 2, so the array gets three bytes: 97, 43 and 98.
            size = Len(in_PostData) - 1
            ' On empty input the caller's array is left exactly as it was.
            If size < 0 Then Exit Sub

            ReDim out_ByteArray(size)

            For i = 0 To size
                ch = Mid$(in_PostData, i + 1, 1)

                If ch = Space(1) Then ch = "+"

                ' Asc returns a code page value. A code that does not fit in a Byte raises an
                ' overflow, and the Catch ends the process with code 1.
                out_ByteArray(i) = Asc(ch)
            Next i
        Catch ex As Exception
            Console.WriteLine("Fehler beim packen der POST Daten")
            Console.WriteLine("Error: " + ex.Message)
            Environment.Exit(1)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the arguments into one string and cuts it at each "/". A piece counts as a switch
    ''' only when it starts with a letter followed by a space, and everything after those two
    ''' characters, trimmed, becomes the value.
    ''' </summary>
    Private Sub Parse_Commandline(ByVal str_args() As String)
        Dim i As Integer
        Dim x$, s$
        Try
            x$ = ""
            For i = 0 To UBound(str_args)
                ' For example, the arguments /u, bob, /d and 42 join to "/u bob /d 42 ", with a
                ' trailing space.
                x$ = x$ & str_args(i) & " "
            Next i

            ' "/?" or "-?" anywhere, even inside a value, stops the program at once through End.
            If InStr(x$, "/?") > 0 Or InStr(x$, "-?") > 0 Then End

            ' Splitting "/u bob /d 42 " gives "", "u bob " and "d 42 ". A value that itself
            ' contains "/" is cut at that character.
            arr_Args = Split(x$, "/")

            For i = LBound(arr_Args) To UBound(arr_Args)
                ' Lower-casing lets /U and /u match alike. Pieces with unknown letters, or with no
                ' space after the letter, are ignored, and when a switch repeats, its last value
                ' wins.
                s$ = LCase$(Left$(arr_Args(i), 2))
                If s$ = "? " Then
                    End
                ElseIf (s$ = "u ") Then
                    ' Dropping two characters removes the letter and its space. Trim then strips
                    ' the trailing space added during joining, so "u bob " gives "bob".
                    edk_User = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))
                ElseIf (s$ = "p ") Then
                    edk_Password = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))
                ElseIf (s$ = "f ") Then
                    edk_Folder = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))
                ElseIf (s$ = "d ") Then
                    edk_DocID = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))
                ElseIf (s$ = "t ") Then
                    edk_Datum = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))
                ElseIf (s$ = "b ") Then
                    edk_Belegart = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))

                ElseIf (s$ = "g ") Then
                    edk_Dokumenttyp = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))
                ElseIf (s$ = "a ") Then
                    edk_Auftragnr = Trim(Right$(arr_Args(i), Len(arr_Args(i)) - 2))

                End If
            Next i
        Catch ex As Exception
            Console.WriteLine("Fehler beim Auslesen der Befehlszeilen Argumente")
            Console.WriteLine("Error: " + ex.Message)
            Environment.Exit(1)
        End Try

    End Sub

    ''' <summary>
    ''' Reports whether the directory exists, and returns False when Directory.Exists throws.
    ''' </summary>
    Private Function FolderExist(ByVal dn As String) As System.Boolean
        Try
            If Directory.Exists(dn) Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

End Module
