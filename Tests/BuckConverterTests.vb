Imports DigitalBuckConverter

''' <summary>
''' The Digital Buck Converter panel on the stand-in board 0x0003, whose input is 12000 mV and
''' whose PWM duty is VSet x 1023 / 12000.
''' </summary>
Public Class BuckConverterTests
    Inherits PanelTests(Of Project)

    Shared Function Settings(ByVal Form As Project) As Decimal()
        Return {Form.VIncrementBox.Value, Form.VOffsetBox.Value, Form.VInADCFactorBox.Value, Form.VSetMaxBox.Value, Form.VSetMinBox.Value, Form.VSetBox.Value, Form.PGainBox.Value, Form.IGainBox.Value, Form.DGainBox.Value}
    End Function

    Shared Sub Enter(ByVal Form As Project, ByVal Values As Decimal())
        Form.VIncrementBox.Value = Values(0)
        Form.VOffsetBox.Value = Values(1)
        Form.VInADCFactorBox.Value = Values(2)
        Form.VSetMaxBox.Value = Values(3)
        Form.VSetMinBox.Value = Values(4)
        Form.VSetBox.Value = Values(5)
        Form.PGainBox.Value = Values(6)
        Form.IGainBox.Value = Values(7)
        Form.DGainBox.Value = Values(8)
    End Sub

    <Fact>
    Sub StartShowsTheBoardsIdentity()
        ShowsTheIdentity("Digital Buck Converter", "0003-01")
    End Sub

    ''' <summary>
    ''' The first exchange of a new panel only reads, so the board's settings fill it before any
    ''' of the panel's own are written; Read Data reads them again over what was typed.
    ''' </summary>
    <Fact>
    Sub FirstExchangeAndReadDataFillTheFormFromTheBoard()
        Dim Written As Decimal() = {25, 40, 900, 9000, 500, 6000, 120, 7, 3}
        Dim Writer As Project = Open(Of Project)()
        Enter(Writer, Written)
        Writer.IncrementModeRadioButton.Checked = True
        Writer.DataUpdateButton.PerformClick()
        Assert.True(Until(Function() Writer.PWMDutyBox.Text = "49.95"))
        Writer.Close()

        Dim Form As Project = Open(Of Project)()
        Assert.Equal(Written, Settings(Form))
        Assert.Equal({"Microcontroller: PIC18F14K50", "Microcontroller Revision: 2", "Vdd: 5000 mV", "49.95", "12000", "5994"},
                     {Form.Microcontroller.Text, Form.MicrocontrollerRevision.Text, Form.VddLabel.Text, Form.PWMDutyBox.Text, Form.VInBox.Text, Form.VRefBox.Text})
        Assert.True(Form.IncrementModeRadioButton.Checked)
        Enter(Form, {1, 1, 1, 1, 1, 1, 1, 1, 1})
        Form.ReadButton.PerformClick()
        Until(Function() Settings(Form).SequenceEqual(Written))
        Assert.Equal(Written, Settings(Form))
    End Sub

    ''' <summary>
    ''' Negative offsets and gains go out as two's complement and come back as they were.
    ''' </summary>
    <Fact>
    Sub SendWritesTheSettingsThatTheNextReadReturns()
        Dim Sent As Decimal() = {10, -5, 1100, 8000, 700, 3000, -300, -2, -32768}
        Dim Form As Project = Open(Of Project)()
        Enter(Form, Sent)
        Form.DataUpdateButton.PerformClick()
        Assert.True(Until(Function() Form.PWMDutyBox.Text = "24.93"))
        Enter(Form, {0, 0, 0, 0, 0, 0, 0, 0, 0})
        Form.ReadButton.PerformClick()
        Until(Function() Settings(Form).SequenceEqual(Sent))
        Assert.Equal(Sent, Settings(Form))
    End Sub

    <Fact>
    Sub CommunicationMethodSetsWhenExchangesRun()
        Dim Form As Project = Open(Of Project)()
        Form.CommunicationDisabled.Checked = True
        Form.VSetBox.Value = 1200
        Pump()
        Assert.NotEqual("9.97", Form.PWMDutyBox.Text)
        Assert.False(Form.DataUpdateButton.Enabled Or Form.USBCommunicationInterval.Enabled)

        ' Choosing Manual runs one exchange; after it, one runs for each Send.
        Form.ManualCommunication.Checked = True
        Assert.True(Until(Function() Form.PWMDutyBox.Text = "9.97"))
        Form.VSetBox.Value = 2400
        Pump()
        Assert.Equal("9.97", Form.PWMDutyBox.Text)
        Form.DataUpdateButton.PerformClick()
        Assert.True(Until(Function() Form.PWMDutyBox.Text = "19.94"))

        ' Interval runs one exchange a tick, as often as the box says.
        Form.USBCommunicationInterval.Value = 88888
        Form.IntervalCommunication.Checked = True
        Pump()
        Form.VSetBox.Value = 3600
        Pump()
        Assert.Equal("19.94", Form.PWMDutyBox.Text)
        Form.USBCommunicationInterval.Value = 100
        Assert.True(Typed(Form.VSetBox, 3600, Function() Form.PWMDutyBox.Text = "29.91"))

        ' Continuous runs exchanges back to back: what is typed is sent, or a reply overwrites it.
        Form.ContinousCommunication.Checked = True
        Pump()
        Form.VSetBox.Value = 4800
        Assert.True(Until(Function() Form.VSetBox.Value <> 4800 OrElse Form.PWMDutyBox.Text = "39.98"))
        Form.ManualCommunication.Checked = True
        Pump()
    End Sub

    ''' <summary>
    ''' Each mode button sends its mode at once, which a new panel then reads from the board.
    ''' </summary>
    <Fact>
    Sub ModeButtonsSendTheirModeAtOnce()
        For Each Mode In {"PIDModeRadioButton", "IncrementModeRadioButton", "NormalModeRadioButton"}
            Dim Form As Project = Open(Of Project)()
            CType(Form.Controls.Find(Mode, True)(0), RadioButton).Checked = True
            Pump()
            Form.Close()
            Assert.True(CType(Open(Of Project)().Controls.Find(Mode, True)(0), RadioButton).Checked)
        Next
    End Sub

    <Fact>
    Sub ResetRestartsTheBoardInItsPowerOnState()
        Dim Form As Project = Open(Of Project)()
        Form.VSetBox.Value = 7000
        Form.DataUpdateButton.PerformClick()
        Assert.True(Until(Function() Form.VRefBox.Text = "6991"))
        Assert.True(Replugs(Form, "ResetButton"))
        Assert.Equal(5000D, Form.VSetBox.Value)
    End Sub
End Class
