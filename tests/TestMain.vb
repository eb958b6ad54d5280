''' <summary>
''' Runs the xunit console runner inside this process. The process then has no command-line
''' argument of its own, so a form shown by a test starts as a user's plain start does.
''' </summary>
Module TestMain
    Function Main() As Integer
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        Return AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(strDir, "xunit.console.exe"),
            {Path.Combine(strDir, "solriVik.Tests.exe"), "-noshadow", "-parallel", "none", "-appdomains", "denied"})
    End Function
End Module
