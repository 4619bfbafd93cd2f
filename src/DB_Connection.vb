Public Class DB_Connection

    'Connection string of the Coldstrt database, from the program's config file (Coldstrt.exe.config)
    Public ReadOnly Property scoDBConnection As String
        Get
            Return System.Configuration.ConfigurationManager.ConnectionStrings("scoDBConnection").ConnectionString
        End Get
    End Property

End Class
