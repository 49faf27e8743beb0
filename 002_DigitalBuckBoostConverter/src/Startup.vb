Module Startup

    ' Allocates a console window for the current process' standard output if no console has already been allocated.
    ' Returns True is a console was successfully created, False if the process already had a console or no console could be created.
    Public Declare Auto Function AllocConsole Lib "kernel32.dll" () As Boolean

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for COM-based features such as the
    ''' clipboard, drag and drop and common dialogs.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Dim Arguments As String()
        
        ' Get command line arguments as a string array
        Arguments = System.Environment.GetCommandLineArgs()
        
        ' Element 0 is always the program path, so only a length above 1 means the user passed
        ' options.
        If Arguments.Length > 1 Then
            ' If started from a command prompt, forward command line to our
            ' main console code if there are any non-zero arguments...
            AllocConsole()    ' Create a console window for this process
            ConsoleMain(Arguments)
        Else
            ' Load the Windows Forms main form if there are no user parameters
            Application.EnableVisualStyles()
            ' This must run before any window is created, or it throws InvalidOperationException.
            Application.SetCompatibleTextRenderingDefault(False)
            Application.Run(New Project())
        End If
        
    End Sub
    
    Public Sub ConsoleMain(ByVal Arguments As String())
        Dim Pause As Boolean = False    ' Initially we assume user did not request a pause before exit
        Dim x As Integer
        Dim KeyValuePair As String()    ' Pairs of key-value arguments (e.g., -S=8421 or -O)
        
        ' Check command line parameters - note that the first argument is the path and file name
        ' of this application that Windows automatically adds for us.
        For x = 1 To Arguments.Length - 1
            ' An argument without "=" still gives a one-element array, so element 0 always exists.
            KeyValuePair = Arguments(x).Split("="c)      ' Split user parameters into a key-value pair
            Select Case KeyValuePair(0)
                ' Any key other than "-pause" is silently ignored.
                Case "-pause"   ' Simulation specific pause - wait for user to press <ENTER> before exit (note that you can use CorFlags to permanently set "Run Console Application" for your project... maybe)
                    Pause = True
            End Select
        Next
        
        ' Our console application block our main application thread, so if we 
        ' initially started the code in console mode, pause here before 
        ' ending the process
        If Pause Then
            Console.WriteLine()
            Console.Write("Press ENTER to continue")
            ' If input is redirected and already at its end, this returns Nothing at once instead
            ' of waiting.
            Console.ReadLine()
        End If
        
    End Sub

End Module
