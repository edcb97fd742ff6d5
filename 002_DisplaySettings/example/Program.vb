' Example: hands Display_Settings one control of each kind it binds, the way another program's
' display-settings dialog would; Apply calls UpdateSettings and shows its result and the messages
' of the display calls (DebugMSG).
Imports System.Drawing
Imports System.Windows.Forms

Module Program
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread, so Main keeps this
    ''' attribute.
    ''' </summary>
    <STAThread>
    Sub Main()
        Dim Form As New Form With {.Text = "Display settings", .ClientSize = New Size(520, 430)}
        Dim Panel As New Panel With {.Bounds = New Rectangle(10, 10, 400, 120), .BorderStyle = BorderStyle.FixedSingle}
        Dim Selection As New ComboBox With {.Bounds = New Rectangle(10, 140, 400, 24)}
        Dim SizeBar As New TrackBar With {.Bounds = New Rectangle(10, 170, 250, 45)}
        Dim SizeText As New Label With {.Bounds = New Rectangle(270, 175, 140, 24)}
        Dim Bpp As New ComboBox With {.Bounds = New Rectangle(10, 220, 120, 24)}
        Dim Frequency As New ComboBox With {.Bounds = New Rectangle(140, 220, 120, 24)}
        Dim Primary As New CheckBox With {.Text = "Primary", .Bounds = New Rectangle(10, 250, 100, 24)}
        Dim Attached As New CheckBox With {.Text = "Attached", .Bounds = New Rectangle(120, 250, 100, 24)}
        Dim Apply As New Button With {.Text = "Apply", .Bounds = New Rectangle(330, 250, 80, 26)}
        Dim Result As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Bounds = New Rectangle(10, 285, 500, 135)}
        ' Every control is added to the form before it is handed to Settings, so each one already
        ' has a parent when Settings receives it.
        Form.Controls.AddRange(New Control() {Panel, Selection, SizeBar, SizeText, Bpp, Frequency, Primary, Attached, Apply, Result})

        Dim Settings As New Display_Settings.Display_Settings()
        Settings.PanelDisplay = Panel
        Settings.DisplaySelection = Selection
        Settings.SizeDisplay = SizeBar
        Settings.SizeStringDisplay = SizeText
        Settings.BPPDisplay = Bpp
        Settings.FrequencyDisplay = Frequency
        Settings.PrimaryDisplay = Primary
        Settings.AttachedDisplay = Attached
        ' Each message is trimmed and given its own CRLF, so the messages of one run stack as
        ' separate lines in Result.
        AddHandler Settings.DebugMSG, Sub(Message) Result.AppendText(Message.Trim() & vbCrLf)
        AddHandler Apply.Click, Sub()
                                    ' Clearing first leaves only the messages raised during this
                                    ' Apply in the box.
                                    Result.Clear()
                                    Dim Outcome = Settings.UpdateSettings()
                                    ' The outcome line comes after the messages that
                                    ' UpdateSettings raised while it ran.
                                    Result.AppendText("UpdateSettings: " & Outcome.ToString() & vbCrLf)
                                End Sub
        ' Application.Run blocks until the form is closed, and the handlers above run on this
        ' thread.
        Application.Run(Form)
    End Sub
End Module
