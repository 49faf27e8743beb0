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
    ''' Pumps messages until Condition holds, and says whether it did within the time.
    ''' </summary>
    Shared Function Until(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Deadline As Date = Date.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            If Condition() Then Return True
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
    Shared Function Typed(ByVal Box As NumericUpDown, ByVal Value As Decimal, ByVal Condition As Func(Of Boolean)) As Boolean
        Return Until(Function()
                         Box.Value = Value
                         Return Condition()
                     End Function)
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

    Shared Function Open(Of T As {Form, New})() As T
        Dim Form As New T
        Opened.Add(Form)
        Form.Show()
        Assert.True(Until(Function() Connected(Form)))
        Return Form
    End Function

    ''' <summary>
    ''' The handles that this process holds on pseudo-terminals, where the stand-in boards sit.
    ''' </summary>
    Shared Function BoardHandles() As Integer
        Dim Target(255) As Byte
        Return Directory.GetFiles("/proc/self/fd").Count(Function(Fd) Text.Encoding.UTF8.GetString(Target, 0, Math.Max(0, readlink(Fd, Target, 256))).StartsWith("/dev/pts/"))
    End Function

    Shared Sub ReleasesTheBoardOnClosing(Of T As {Form, New})()
        Dim Before As Integer = BoardHandles()
        Dim Form As T = Open(Of T)()
        Assert.Equal(Before + 1, BoardHandles())
        Form.Close()
        Assert.Equal(Before, BoardHandles())
        Open(Of T)()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Form In Opened
            If Not Form.IsDisposed Then Form.Close()
        Next
        Opened.Clear()
        Pump(0.1)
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
    ''' again, while the other panel, whose board stays, stays connected.
    ''' </summary>
    <Fact>
    Sub EachPanelFollowsItsOwnBoardBeingRemovedAndPluggedIn()
        Dim Buck As DigitalBuckConverter.Project = Open(Of DigitalBuckConverter.Project)()
        Dim BuckBoost As DigitalBuckBoostConverter.Project = Open(Of DigitalBuckBoostConverter.Project)()
        For Each Pair In {({CType(Buck, Form), BuckBoost}), ({CType(BuckBoost, Form), Buck})}
            Dim Replugged As Form = Pair(0), Steady As Form = Pair(1)
            Dim StayedConnected As Boolean = True
            Dim Watch = Function(Condition As Func(Of Boolean)) Until(Function()
                                                                           StayedConnected = StayedConnected And Connected(Steady)
                                                                           Return Condition()
                                                                       End Function)
            CType(Replugged.Controls.Find("ResetButton", True)(0), Button).PerformClick()
            Assert.True(Watch(Function() Shown(Replugged, "LabelStatus") = "Status: Disconnected"))
            Assert.True(Watch(Function() Connected(Replugged)))
            Assert.True(StayedConnected)
        Next
    End Sub
End Class
