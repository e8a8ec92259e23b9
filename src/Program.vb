''' <summary>
''' Passes this assembly to Foxtable.Host.Run, which runs the program.
''' </summary>
Module Program
    Sub Main()
        Foxtable.Host.Run(GetType(Program).Assembly)
    End Sub
End Module
