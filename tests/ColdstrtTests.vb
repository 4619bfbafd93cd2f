'Runs the built Coldstrt.exe under mono as a user does, against the SQL Server stand-in on the port
'of its config file, and reads what it and the stand-ins print. Run under Xvfb.
Public Class ColdstrtTests

    ''' <summary>
    ''' Climbs four folders up from the test binaries to the folder that holds src and stubs; every
    ''' path below is built from it, so the test output must lie four levels deep.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>
    ''' /b stays last so Run can append the Belegart as its value; the expected post data and
    ''' starter lines repeat hans, geheim, 4711, 15.03.2009, A12 and KA, so they change together.
    ''' </summary>
    Private Shared ReadOnly Arguments As String() = {"/u", "hans", "/p", "geheim", "/f", "F1", "/d", "4711", "/t", "15.03.2009", "/a", "A12", "/g", "KA", "/b"}

    ''' <summary>
    ''' Each odwek_belegart row names its folder in a different column (HOST the fifth, UVM the
    ''' sixth, EDOKA the eighth, ZV below the seventh) and fills the rest with x, so reading the
    ''' wrong column shows as _folder=x; the DDE test expects GUI7 and SYS8 from applikation row 1.
    ''' </summary>
    Private Const Settings As String =
        "INSERT INTO applikation VALUES (1, 'GUI7', 'SYS8'); INSERT INTO applikation VALUES (2, 'GUI-2', 'SYS-2');" &
        "INSERT INTO odwek_belegart VALUES ('HOST', 'http://localhost/host', 'SRV-HOST', 'ODWEK', 'Ordner HOST', 'x', 'x', 'x');" &
        "INSERT INTO odwek_belegart VALUES ('UVM', 'http://localhost/uvm', 'SRV-UVM', 'ODWEK', 'x', 'Ordner UVM', 'x', 'x');" &
        "INSERT INTO odwek_belegart VALUES ('EDOKA', 'http://localhost/edoka', 'SRV-EDOKA', 'ODWEK', 'x', 'x', 'x', 'Ordner EDOKA');"

    ''' <summary>
    ''' Kept apart so that BrowserView_BelegartWithoutRow can leave ZV without a row.
    ''' </summary>
    Private Const ZvRow As String = "INSERT INTO odwek_belegart VALUES ('ZV', 'http://localhost/zv', 'SRV-ZV', 'ODWEK', 'x', 'x', 'Ordner ZV', 'x');"

    'Runs check with the stand-in started on src/Coldstrt.sql and the given rows (with none, on an empty database)
    Private Shared Sub WithDatabase(rows As String, check As Action)
        Dim start As New ProcessStartInfo("dotnet") With {.RedirectStandardOutput = True}
        start.ArgumentList.Add(Path.Combine(Root, "stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll"))
        If rows IsNot Nothing Then
            Dim script = Path.GetTempFileName()
            File.WriteAllText(script, rows)
            start.ArgumentList.Add(Path.Combine(Root, "src/Coldstrt.sql"))
            start.ArgumentList.Add(script)
        End If
        Using server = Process.Start(start)
            Try
                Assert.NotNull(server.StandardOutput.ReadLine())
                check()
            Finally
                server.Kill()
                server.WaitForExit()
            End Try
        End Using
    End Sub

    Private Shared Function Run(belegart As String) As (Output As String, ExitCode As Integer)
        Dim start As New ProcessStartInfo("mono") With {.RedirectStandardOutput = True}
        start.ArgumentList.Add(Path.Combine(Root, "src/bin/Debug/net48/Coldstrt.exe"))
        For Each argument In Arguments.Append(belegart)
            start.ArgumentList.Add(argument)
        Next
        start.Environment("LANG") = "de_CH.UTF-8"
        'xdotool closes the message box once it is up. Its X connection opens before the program's: this Xvfb
        'drops connections that open at the same moment. Another starts where one has given up.
        Dim closerStart As New ProcessStartInfo("xdotool", "search --sync --onlyvisible --name Coldstrt" & String.Concat(Enumerable.Repeat(" sleep 0.5 key Return", 6))) With {.RedirectStandardError = True}
        Dim closer = Process.Start(closerStart)
        Threading.Thread.Sleep(300)
        Using program = Process.Start(start)
            ' Reading starts before the wait, so a full output pipe cannot stall the program.
            Dim output = program.StandardOutput.ReadToEndAsync()
            While Not program.WaitForExit(500)
                If closer.HasExited Then closer = Process.Start(closerStart)
            End While
            ' A closer still waiting in --sync would otherwise press Return on the next run's
            ' window.
            If Not closer.HasExited Then closer.Kill()
            Return (output.Result, program.ExitCode)
        End Using
    End Function

    <Fact>
    Public Sub MissingSettings_StopsWithDatabaseError()
        WithDatabase(Nothing, Sub()
                Dim result = Run("UVM")
                Assert.Contains("Fehler beim Einlesen der Programmparameter von der Datenbank", result.Output)
                Assert.Contains("no such table: applikation_odwek", result.Output)
                Assert.Equal(1, result.ExitCode)
                     End Sub)
    End Sub

    <Fact>
    Public Sub BrowserView_NavigatesToRetrievalOfEachBelegart()
        ' The ODWEK row in applikation_odwek picks the browser view; ARCHIV is expected to use the
        ' EDOKA row, and only ZV's post data ends in Paginator without a trailing ampersand.
        WithDatabase("INSERT INTO applikation_odwek VALUES ('ODWEK');" & Settings & ZvRow, Sub()
                Dim expected = {
                    ("HOST", "http://localhost/host", "_server=SRV-HOST&_user=hans&_password=geheim&Dokument-Id=4711&_folder=Ordner HOST&Erstellung od. Valuta Datum=15.03.2009&"),
                    ("UVM", "http://localhost/uvm", "_server=SRV-UVM&_user=hans&_password=geheim&Auftrag-Nr.=A12&Dokumenttyp=KA&_folder=Ordner UVM&Dokument-ID=4711&Erfassungsdatum=15.03.2009&"),
                    ("ZV", "http://localhost/zv", "_server=SRV-ZV&_user=hans&_password=geheim&Auftrag-Nr.=A12&Dokumenttyp=KA&_folder=Ordner ZV&Paginator=4711"),
                    ("ARCHIV", "http://localhost/edoka", "_server=SRV-EDOKA&_user=hans&_password=geheim&Dokument-Id=4711&_folder=Ordner EDOKA&Archiv-Datum=15.03.2009&")}
                For Each branch In expected
                    Dim result = Run(branch.Item1)
                    Assert.Contains("Navigate URL: " & branch.Item2 & vbLf, result.Output)
                    Assert.Contains("Navigate PostData: _function=retrieve&_logoff=1&" & branch.Item3, result.Output)
                    Assert.Contains("Navigate Headers: Content-Type: application/x-www-form-urlencoded" & vbCrLf & "Cache-Control: no-cache" & vbCrLf, result.Output)
                    Assert.Equal(0, result.ExitCode)
                Next
                     End Sub)
    End Sub

    <Fact>
    Public Sub BrowserView_BelegartWithoutRow_StopsWithBrowserError()
        WithDatabase("INSERT INTO applikation_odwek VALUES ('ODWEK');" & Settings, Sub()
                Dim result = Run("ZV")
                Assert.Contains("ffnen des Internet Explorers", result.Output)
                ' No Navigate line shows that the program stopped before any navigation when ZV
                ' has no odwek_belegart row.
                Assert.DoesNotContain("Navigate", result.Output)
                Assert.Equal(1, result.ExitCode)
                     End Sub)
    End Sub

    <Fact>
    Public Sub DdeView_StartsOldStarterForEachBelegart()
        WithDatabase("INSERT INTO applikation_odwek VALUES ('DDE');" & Settings, Sub()
                Dim common = "coldstrtold.exe /e GUI7 /S SYS8 /U hans /P geheim /f F1 /d 4711 /t 15.03.2009"
                ' ZV passes here although Settings has no ZV row, so the old starter's path needs
                ' no odwek_belegart row; ARCHIV adds no /b at all, which the trailing vbLf checks.
                For Each branch In {("HOST", " /b HOST"), ("UVM", " /b UVM /a A12 /g KA"), ("ZV", " /b ZV /a A12 /g KA"), ("ARCHIV", "")}
                    Dim result = Run(branch.Item1)
                    Assert.Contains(common & branch.Item2 & vbLf, result.Output)
                    Assert.Equal(0, result.ExitCode)
                Next
                     End Sub)
    End Sub

End Class
