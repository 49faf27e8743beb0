Imports System.IO

' The tests share the two stand-in boards, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Works the panels as a person would: shows them, pumps their messages while their workers
''' exchange reports with the stand-in boards, and reads what they show. Every panel a test opens
''' is closed after it.
''' </summary>
Public Class Panel
    Implements IDisposable

    Shared ReadOnly Opened As New List(Of Form)

    Declare Function readlink Lib "libc" (ByVal Path As String, ByVal Buffer As Byte(), ByVal Size As Integer) As Integer

    ''' <summary>
    ''' Each panel's worker loops for the life of the process and holds a pool thread, so the pool
    ''' starts with room for every panel that the tests open.
    ''' </summary>
    Shared Sub New()
        ThreadPool.SetMaxThreads(1000, 1000)
        ThreadPool.SetMinThreads(500, 500)
    End Sub

    ''' <summary>
    ''' Pumps messages until Condition holds, and says whether it did within the time. Once it
    ''' holds, replies still on the way land before the test acts, as a person lets the panel
    ''' settle: a reply overwrites the boxes with what its report carried.
    ''' </summary>
    Shared Function Until(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Deadline As Date = Date.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            If Condition() Then
                Pump(0.2)
                Return True
            End If
            Thread.Sleep(5)
        Loop While Date.Now < Deadline
        Return False
    End Function

    ''' <summary>
    ''' Pumps messages for a while, for exchanges that change nothing on screen.
    ''' </summary>
    Shared Sub Pump(Optional ByVal Seconds As Double = 0.5)
        Until(Function() False, Seconds)
    End Sub

    ''' <summary>
    ''' Types Value into Box until Condition holds: while exchanges run back to back, a reply can
    ''' overwrite what was typed before the next report took it.
    ''' </summary>
    Shared Function Typed(ByVal Box As NumericUpDown, ByVal Value As Decimal, ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Return Until(Function()
                         Box.Value = Value
                         Return Condition()
                     End Function, Seconds)
    End Function

    Shared Function Shown(ByVal Form As Form, ByVal Name As String) As String
        Return Form.Controls.Find(Name, True)(0).Text
    End Function

    ''' <summary>
    ''' Connected, with the first exchange after the connection done.
    ''' </summary>
    Shared Function Connected(ByVal Form As Form) As Boolean
        Return Shown(Form, "LabelStatus") = "Status: Connected" AndAlso Shown(Form, "Microcontroller") <> "Microcontroller: N/A"
    End Function

    ''' <summary>
    ''' Whether the controls that need a board are enabled: all of them, or none.
    ''' </summary>
    Shared Function Enabled(ByVal Form As Form) As Boolean?
        Dim States = {"ReadButton", "ResetButton", "BootloaderButton", "VSetBox"}.Select(Function(Name) Form.Controls.Find(Name, True)(0).Enabled).Distinct().ToArray()
        Return If(States.Length = 1, States(0), New Boolean?)
    End Function

    Shared Sub Click(ByVal Form As Form, ByVal Name As String)
        CType(Form.Controls.Find(Name, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Records each status that the panel shows from now on, however briefly.
    ''' </summary>
    Shared Function Statuses(ByVal Form As Form) As List(Of String)
        Dim Seen As New List(Of String)
        AddHandler Form.Controls.Find("LabelStatus", True)(0).TextChanged, Sub(Label, E) Seen.Add(CType(Label, Control).Text)
        Return Seen
    End Function

    ''' <summary>
    ''' Clicks the button, and says whether the panel lost its board and connected again in time.
    ''' </summary>
    Shared Function Replugs(ByVal Form As Form, ByVal Name As String, Optional ByVal Seconds As Double = 5) As Boolean
        Dim Seen As List(Of String) = Statuses(Form)
        Click(Form, Name)
        Return Until(Function() Seen.Contains("Status: Disconnected") AndAlso Connected(Form), Seconds)
    End Function

    Shared Function Open(Of T As {Form, New})(Optional ByVal Connects As Boolean = True) As T
        Dim Form As New T
        Opened.Add(Form)
        Form.Show()
        If Connects Then Assert.True(Until(Function() Connected(Form)))
        Return Form
    End Function

    ''' <summary>
    ''' The pseudo-terminals that this process holds handles on, where the stand-in boards sit: a
    ''' board's device path, once for each handle.
    ''' </summary>
    Shared Function BoardHandles() As String()
        Dim Target(255) As Byte
        Return Directory.GetFiles("/proc/self/fd").Select(Function(Fd) Text.Encoding.UTF8.GetString(Target, 0, Math.Max(0, readlink(Fd, Target, 256)))).Where(Function(Name) Name.StartsWith("/dev/pts/")).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Form In Opened
            If Not Form.IsDisposed Then Form.Close()
        Next
        Opened.Clear()
        Pump(0.1)
        ' The closed panels' drawing objects are finalized now, while nothing draws: libgdiplus
        ' is not safe to use from two threads at once.
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class

''' <summary>
''' The tests that run the same way on either panel.
''' </summary>
Public MustInherit Class PanelTests(Of T As {Form, New})
    Inherits Panel

    Shared Sub ShowsTheIdentity(ByVal Product As String, ByVal Serial As String)
        Dim Form As T = Open(Of T)()
        Assert.Equal({"Status: Connected", "Input Data Length: 64", "Output Data Length: 64", "Version: 1.02", "Manufacturer: Converter Stand-in", "Product: " & Product, "Serial: " & Serial},
                     {"LabelStatus", "LabelInputDataLength", "LabelOutputDataLength", "LabelVersion", "LabelManufacturer", "LabelProduct", "LabelSerial"}.Select(Function(Name) Shown(Form, Name)).ToArray())
        Assert.True(Enabled(Form))
    End Sub

    <Fact>
    Sub BootloaderTakesTheBoardAwayUntilItReturns()
        Dim Form As T = Open(Of T)()
        Click(Form, "BootloaderButton")
        Assert.True(Until(Function() Shown(Form, "LabelStatus") = "Status: Disconnected"))
        Assert.False(Enabled(Form))
        Assert.False(Until(Function() Connected(Form), 2))
        Assert.True(Until(Function() Connected(Form), 5))
    End Sub

    ''' <summary>
    ''' One command goes in each report, reset before bootloader before read: with all three
    ''' asked for at once, the board resets and is back at once, not after the bootloader's wait.
    ''' </summary>
    <Fact>
    Sub OneCommandGoesOutAtATimeInItsOrder()
        Dim Form As T = Open(Of T)()
        Click(Form, "ReadButton")
        Click(Form, "BootloaderButton")
        Assert.True(Replugs(Form, "ResetButton", 2))
    End Sub

    <Fact>
    Sub ClosingReleasesTheBoard()
        Dim Before As Integer = BoardHandles().Length
        Dim Form As T = Open(Of T)()
        Assert.Equal(Before + 1, BoardHandles().Length)
        Form.Close()
        Assert.Equal(Before, BoardHandles().Length)
        Open(Of T)()
    End Sub
End Class

Public Class BothPanels
    Inherits Panel

    Shared Function Run(ByVal Program As String, ByVal Argument As String) As Process
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Program) & """ " & Argument)
        Info.UseShellExecute = False
        Info.RedirectStandardInput = True
        Info.RedirectStandardOutput = True
        Return Process.Start(Info)
    End Function

    <Theory>
    <InlineData("DigitalBuckConverter.exe")>
    <InlineData("DigitalBuckBoostConverter.exe")>
    Sub ConsoleStartWaitsForEnterOnlyWithPause(ByVal Program As String)
        Using Paused As Process = Run(Program, "-pause")
            Assert.False(Paused.WaitForExit(1500))
            Paused.StandardInput.WriteLine()
            Assert.True(Paused.WaitForExit(10000))
            Assert.Equal(Environment.NewLine & "Press ENTER to continue", Paused.StandardOutput.ReadToEnd())
        End Using
        Using Other As Process = Run(Program, "-other=1")
            Assert.True(Other.WaitForExit(10000))
            Assert.Equal("", Other.StandardOutput.ReadToEnd())
        End Using
    End Sub

    ''' <summary>
    ''' A reset takes a board off the bus and plugs it in again: its panel disconnects and connects
    ''' again, while the other panel, whose board stays, shows no change.
    ''' </summary>
    <Fact>
    Sub EachPanelFollowsItsOwnBoardBeingRemovedAndPluggedIn()
        Dim Buck As Form = Open(Of DigitalBuckConverter.Project)()
        Dim BuckBoost As Form = Open(Of DigitalBuckBoostConverter.Project)()
        For Each Pair In {({Buck, BuckBoost}), ({BuckBoost, Buck})}
            Dim Steady As List(Of String) = Statuses(Pair(1))
            Assert.True(Replugs(Pair(0), "ResetButton"))
            Assert.Empty(Steady)
        Next
    End Sub
End Class
