Imports System.IO
Imports DigitalBuckBoostConverter

''' <summary>
''' The Digital Buck-Boost Converter panel on the stand-in board 0x0004, which drives a 10 ohm
''' load from 12000 mV while its output is on: VOut is the lower of the voltage setting and the
''' current setting x 10, IOut is VOut / 10 and IIn is VOut x IOut / 12000.
''' </summary>
Public Class BuckBoostConverterTests
    Inherits PanelTests(Of Project)

    Shared Function Readings(ByVal Form As Project) As String
        Return Form.IInBox.Text & " " & Form.IOutBox.Text & " " & Form.VOutBox.Text
    End Function

    ''' <summary>
    ''' Opens a panel and switches the board's output on with these settings.
    ''' </summary>
    Shared Function SwitchedOn(ByVal Current As Integer, ByVal Voltage As Integer, ByVal Expected As String) As Project
        Dim Form As Project = Open(Of Project)()
        If Form.OutputEnableDisableButton.Text = "Disable" Then Form.OutputEnableDisableButton.PerformClick()
        Form.ISetBox.Value = Current
        Form.VSetBox.Value = Voltage
        Form.OutputEnableDisableButton.PerformClick()
        Assert.True(Until(Function() Readings(Form) = Expected))
        Return Form
    End Function

    ''' <summary>
    ''' Switches the output off again, so that the next test starts with zero settings.
    ''' </summary>
    Shared Sub SwitchOff(ByVal Form As Project)
        Form.ManualCommunication.Checked = True
        Form.OutputEnableDisableButton.PerformClick()
        Assert.True(Until(Function() Readings(Form) = "0 0 0"))
    End Sub

    ''' <summary>
    ''' The device path of the board: the handle that a panel lets go of when it closes.
    ''' </summary>
    Shared Function BoardPath() As String
        Dim Form As Project = Open(Of Project)()
        Dim Released As List(Of String) = BoardHandles().ToList()
        Form.Close()
        Array.ForEach(BoardHandles(), Sub(Path) Released.Remove(Path))
        Return Released.Single()
    End Function

    ''' <summary>
    ''' A board that another program holds, so that it cannot be opened for writing, shows as
    ''' disconnected. It opens the board before any panel does, as the first of a file's handles
    ''' sets its share mode.
    ''' </summary>
    <Fact>
    Sub StartShowsTheBoardsIdentity()
        Using Holder As New FileStream(BoardPath(), FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim Form As Project = Open(Of Project)(False)
            Assert.Equal("Status: Disconnected", Form.LabelStatus.Text)
            Assert.False(Enabled(Form))
        End Using
        ShowsTheIdentity("Digital Buck-Boost Converter", "0004-01")
    End Sub

    ''' <summary>
    ''' A first read takes the board's settings, and the output as on when they are set; Read
    ''' Data reads them again over what was typed. A board with zero settings reads as off.
    ''' </summary>
    <Fact>
    Sub FirstExchangeAndReadDataFillTheFormFromTheBoard()
        SwitchedOn(1000, 5000, "208 500 5000").Close()
        Dim Form As Project = Open(Of Project)()
        Assert.Equal({"Microcontroller: PIC18LF14K50", "Microcontroller Revision: 1", "Disable", "208 500 5000"},
                     {Form.Microcontroller.Text, Form.MicrocontrollerRevision.Text, Form.OutputEnableDisableButton.Text, Readings(Form)})
        Assert.Equal({1000D, 5000D}, {Form.ISetBox.Value, Form.VSetBox.Value})
        Form.ISetBox.Value = 100
        Form.ReadButton.PerformClick()
        Assert.True(Until(Function() Form.ISetBox.Value = 1000))
        SwitchOff(Form)
        Form.Close()
        Assert.Equal("Enable", Open(Of Project)().OutputEnableDisableButton.Text)

        ' Settings above the boxes' Maximum, 2000 mA and 16000 mV with the output on, read as the
        ' Maximum, and the readings still show.
        Using Board As New FileStream(BoardPath(), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Board.Write(New Byte() {0, &H55, &HAA, &H7, &HD0, &H3E, &H80, &H55}.Concat(New Byte(56) {}).ToArray(), 0, 65)
            Board.Read(New Byte(64) {}, 0, 65)
        End Using
        Form = Open(Of Project)()
        Assert.True(Until(Function() Readings(Form) = "2133 1600 16000"))
        Assert.Equal({1500D, 15000D}, {Form.ISetBox.Value, Form.VSetBox.Value})
        SwitchOff(Form)
    End Sub

    <Fact>
    Sub SendWritesTheSettingsWithTheEnableFlag()
        Dim Form As Project = SwitchedOn(1500, 2000, "33 200 2000")
        Form.VSetBox.Value = 3000
        Form.DataUpdateButton.PerformClick()
        Assert.True(Until(Function() Readings(Form) = "75 300 3000"))
        SwitchOff(Form)
    End Sub

    ''' <summary>
    ''' Interval's ticks read while Read is disabled, and send after Send is pressed.
    ''' </summary>
    <Fact>
    Sub CommunicationMethodSetsWhenExchangesRun()
        Dim Form As Project = SwitchedOn(1500, 2000, "33 200 2000")
        Form.CommunicationDisabled.Checked = True
        Form.VSetBox.Value = 3000
        Pump()
        Assert.Equal("33 200 2000", Readings(Form))
        Assert.False(Form.DataUpdateButton.Enabled)

        Form.ManualCommunication.Checked = True
        Assert.True(Until(Function() Readings(Form) = "75 300 3000"))
        Form.VSetBox.Value = 4000
        Pump()
        Assert.Equal("75 300 3000", Readings(Form))

        Form.USBCommunicationInterval.Value = 100
        Form.IntervalCommunication.Checked = True
        Assert.True(Until(Function() Readings(Form) = "133 400 4000"))
        Assert.False(Form.ReadButton.Enabled)
        Assert.False(Typed(Form.VSetBox, 5000, Function() Readings(Form) <> "133 400 4000", 1))
        Form.DataUpdateButton.PerformClick()
        Assert.True(Form.ReadButton.Enabled And Not Form.DataUpdateButton.Enabled)
        Assert.True(Typed(Form.VSetBox, 5000, Function() Readings(Form) = "208 500 5000"))
        Form.ReadButton.PerformClick()
        Assert.True(Form.DataUpdateButton.Enabled And Not Form.ReadButton.Enabled)

        ' Continuous runs exchanges back to back: what is typed is sent, or a reply overwrites it.
        Form.ContinousCommunication.Checked = True
        Pump()
        Form.VSetBox.Value = 3000
        Assert.True(Until(Function() Form.VSetBox.Value <> 3000 OrElse Readings(Form) = "75 300 3000"))
        SwitchOff(Form)
    End Sub

    ''' <summary>
    ''' CV and CC change the labels and request an exchange at once.
    ''' </summary>
    <Fact>
    Sub OperatingModeChangesTheLabelsAndRequestsAnExchange()
        Dim Form As Project = SwitchedOn(1500, 2000, "33 200 2000")
        Form.VSetBox.Value = 3000
        Form.CCRadioButton.Checked = True
        Assert.True(Until(Function() Readings(Form) = "75 300 3000"))
        Assert.Equal({"Max Voltage (mV):", "Current (mA):"}, {Form.VSetLabel.Text, Form.ISetLabel.Text})
        Form.VSetBox.Value = 4000
        Form.CVRadioButton.Checked = True
        Assert.True(Until(Function() Readings(Form) = "133 400 4000"))
        Assert.Equal({"Voltage (mV):", "Max Current (mA):"}, {Form.VSetLabel.Text, Form.ISetLabel.Text})
        SwitchOff(Form)
    End Sub

    ''' <summary>
    ''' Enabling sends the boxes' settings, here limited by the current; disabling sends zeros.
    ''' </summary>
    <Fact>
    Sub OutputEnableAndDisable()
        Dim Form As Project = Open(Of Project)()
        Form.ISetBox.Value = 200
        Form.VSetBox.Value = 5000
        Form.OutputEnableDisableButton.PerformClick()
        Assert.True(Until(Function() Readings(Form) = "33 200 2000"))
        Assert.Equal("Disable", Form.OutputEnableDisableButton.Text)
        Form.OutputEnableDisableButton.PerformClick()
        Assert.True(Until(Function() Readings(Form) = "0 0 0"))
        Assert.Equal("Enable", Form.OutputEnableDisableButton.Text)
    End Sub

    <Fact>
    Sub ResetRestartsTheBoardWithItsOutputOff()
        Dim Form As Project = SwitchedOn(1500, 2000, "33 200 2000")
        Assert.True(Replugs(Form, "ResetButton"))
        Assert.Equal({"Enable", "0 0 0"}, {Form.OutputEnableDisableButton.Text, Readings(Form)})
    End Sub
End Class
