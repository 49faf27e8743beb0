''' <summary>
''' Chooses the launch mode: with any command-line argument it opens a console and scans the
''' arguments, otherwise it shows the Project form; in console mode only -pause has an effect.
''' </summary>
Module Startup
    '-----------------------------------------------------------------------------
    ' Makes sure compiled program turns on command console window, if needed, and 
    ' allows Main to be called from a command process
    '-----------------------------------------------------------------------------
    Declare Auto Function AllocConsole Lib "kernel32.dll" () As Boolean

    Sub Main()
        ' Index 0 holds the executable path, so Length > 1 means at least one real argument.
        Dim Args As String() = Environment.GetCommandLineArgs
        If Args.Length > 1 Then
            AllocConsole()
            ConsoleMain(Args)
        Else
            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)
            Application.Run(New Project)
        End If
    End Sub
    '-----------------------------------------------------------------------------
    ' Command console loop
    '-----------------------------------------------------------------------------
    Sub ConsoleMain(ByVal Arguments As String())

        Dim Pause As Boolean
        Pause = False

        ' Starts at 1 to skip the executable path.
        For argn = 1 To Arguments.Length - 1
            ' parse command argument "parameter"="value"
            Dim strArray() As String
            ' An argument without "=" yields a one-element array holding the whole argument, so
            ' strArray(0) always exists.
            strArray = Arguments(argn).Split("="c)

            ' Matching is case-sensitive, and unrecognized parameters are ignored.
            Select Case strArray(0)

                Case "-pause"
                    Pause = True

            End Select

        Next

        ' Waits for Enter so the output stays visible before the process exits.
        If Pause = True Then
            Console.WriteLine()
            Console.Write("Press ENTER to continue")
            Console.ReadLine()
        End If

    End Sub
End Module
