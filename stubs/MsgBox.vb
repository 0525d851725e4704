' Stand-in for Microsoft.VisualBasic's MsgBox, which needs System.Windows.Forms and throws
' PlatformNotSupportedException on this runtime. It is compiled into SDMClasses, where unqualified
' MsgBox calls bind to it first: it writes the prompt to standard error and answers Ok.
Friend Module MsgBoxStandIn

    Friend Function MsgBox(ByVal Prompt As Object) As MsgBoxResult
        Console.Error.WriteLine(Prompt)
        Return MsgBoxResult.Ok
    End Function

End Module
