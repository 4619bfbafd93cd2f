'Stand-in for coldstrtold.exe, the old DDE starter, which is not on this machine:
'it only writes the arguments it was started with to its console.
Module Coldstrtold

    Sub Main()
        Console.WriteLine("coldstrtold.exe " & Command())
    End Sub

End Module
