' Edits a grid of LED assignments held in UCCNCplugin's shared arrays. Each row and bit column
' gets a NumericUpDown for an LED ID and two check boxes for that bit's invert and flash flags.
' Load builds the controls, DevChanged labels the rows for the current device type, and LoadFields
' copies the shared arrays into the controls. Every edit writes the whole grid straight back to
' those arrays, so it takes effect before it is saved. BackupFields snapshots the arrays after
' loading and saving, and RestoreFields puts the snapshot back if the user declines to save on
' close.
Imports System.Windows.Forms

Public Class ConfigForm
    Inherits Form
    ''' <summary>
    ''' Shared across instances; read from and written to the HelpWindowPos key by this form.
    ''' </summary>
    Public Shared HelpWindowPos As Drawing.Point

    ''' <summary>
    ''' One control per cell, indexed by ID = r * ctrCols + c; with ctrCols = 8, row 2 column 3 is
    ''' ID 19.
    ''' </summary>
    Private aFields() As NumericUpDown
    Private aInvert() As CheckBox
    Private aFlash() As CheckBox
    ''' <summary>
    ''' Marks unsaved edits; it drives the " *" title suffix and the save prompts.
    ''' </summary>
    Private Changed As Boolean = False
    ''' <summary>
    ''' Stays True until Load has finished, so the combo selection made by DevChanged during Load is
    ''' not taken as a user choice.
    ''' </summary>
    Private FormIsLoading As Boolean = True
    ''' <summary>
    ''' True while LoadFields sets the controls, so their change events are not counted as edits.
    ''' </summary>
    Private IsLoading As Boolean = False
    Private UC As Plugininterface.Entry
    Private PluginMain As UCCNCplugin

    ''' <summary>
    ''' Snapshot for RestoreFields: one LED per cell, but invert and flash are kept as one packed
    ''' byte per row.
    ''' </summary>
    Private aSaveLED() As Integer
    Private aSaveInvert() As Byte
    Private aSaveFlash() As Byte
    Private bSaveFullInvert As Boolean = False

    Public Sub New(ByVal CallerPluginMain As UCCNCplugin)
        UC = CallerPluginMain.UC
        PluginMain = CallerPluginMain
        InitializeComponent()
        AddHandler Load, AddressOf ConfigForm_Load
    End Sub

    ''' <summary>
    ''' ORs an extra window class style into the create parameters the form is built with.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim Params As CreateParams = MyBase.CreateParams
            Params.ClassStyle = Params.ClassStyle Or &H200
            Return Params
        End Get
    End Property

    Private Sub ConfigForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim myTextArr() As String
        Dim StartPosition As Drawing.Point
        Dim ID As Integer

        ' Both are undone in btnClose_Click.
        PluginMain.bInConfig = True
        UC.Disablejog(True)

        ' Both positions are stored by btnClose as "X,Y" and read back the way PluginForm_Load
        ' reads MainWindowPos. Manual start position keeps Mono from centring the window after Load.
        myTextArr = UC.Readkey("UCCNC_USBLED_config", "ConfigWindowPos", "0,0").Split(",")
        ' The default "0,0" gives (0,0); the point is applied only inside the primary screen's
        ' working area, otherwise the designer's start position stands.
        StartPosition = New Drawing.Point(Convert.ToInt32(myTextArr(0)), Convert.ToInt32(myTextArr(1)))
        If Screen.PrimaryScreen.WorkingArea.Contains(StartPosition) Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = StartPosition
        End If
        myTextArr = UC.Readkey("UCCNC_USBLED_config", "HelpWindowPos", "0,0").Split(",")
        ' Read without a screen check; the check is made when btnClose_Click saves it.
        HelpWindowPos = New Drawing.Point(Convert.ToInt32(myTextArr(0)), Convert.ToInt32(myTextArr(1)))

        ' The names stand in the order of aiDeviceType, which SelectedIndex indexes.
        cmbDevice.Items.AddRange(UCCNCplugin.asDeviceName)

        ReDim aFields(PluginMain.ctrRows * PluginMain.ctrCols - 1)
        ReDim aInvert(PluginMain.ctrRows * PluginMain.ctrCols - 1)
        ReDim aFlash(PluginMain.ctrRows * PluginMain.ctrCols - 1)
        ReDim aSaveLED(PluginMain.ctrRows * PluginMain.ctrCols - 1)
        ' Invert and flash flags are packed per row, so these hold ctrRows entries, not one per
        ' cell.
        ReDim aSaveInvert(PluginMain.ctrRows - 1)
        ReDim aSaveFlash(PluginMain.ctrRows - 1)
        ' Column c stands under the designer's "Bit 7-c", "Inv" and "Fls" headers (98 px apart) and
        ' row r level with its row label (26 px apart), wherever the form's scaling put them.
        Dim ColPitch As Integer = Label6.Left - Label5.Left
        Dim RowPitch As Integer = lbRow1.Top - lbRow0.Top
        For r As Integer = 0 To PluginMain.ctrRows - 1
            For c As Integer = 0 To PluginMain.ctrCols - 1
                ID = r * PluginMain.ctrCols + c
                ' Width runs from the field column to the invert column less 2 px; Tag carries the
                ' ID that FieldChanged and GetFieldDescription use.
                aFields(ID) = New NumericUpDown With {.Location = New Drawing.Point(Label5.Left + c * ColPitch, lbRow0.Top - 3 + r * RowPitch), .Width = Label14.Left - Label5.Left - 2, .Maximum = UCCNCplugin.MaxLED, .Tag = ID}
                aInvert(ID) = New CheckBox With {.Location = New Drawing.Point(Label14.Left + c * ColPitch, lbRow0.Top + r * RowPitch), .Size = New Drawing.Size(15, 14)}
                aFlash(ID) = New CheckBox With {.Location = New Drawing.Point(Label1.Left + c * ColPitch, lbRow0.Top + r * RowPitch), .Size = New Drawing.Size(15, 14)}
                AddHandler aFields(ID).ValueChanged, AddressOf FieldChanged
                AddHandler aFields(ID).DoubleClick, AddressOf FieldDoubleClick
                If Type.GetType("Mono.Runtime") IsNot Nothing Then
                    ' Mono raises no DoubleClick on a NumericUpDown: its text box's is handed on.
                    AddHandler aFields(ID).Controls.OfType(Of TextBox).First.DoubleClick, Sub(s As Object, ev As EventArgs) FieldDoubleClick(CType(s, Control).Parent, ev)
                End If
                AddHandler aInvert(ID).CheckedChanged, AddressOf FieldChanged
                AddHandler aFlash(ID).CheckedChanged, AddressOf FieldChanged
                Controls.AddRange({aFields(ID), aInvert(ID), aFlash(ID)})
            Next
        Next

        ' DevChanged runs before FormIsLoading is cleared, so the SelectedIndexChanged it raises
        ' is ignored.
        DevChanged()
        LoadFields()
        FormIsLoading = False
    End Sub

    ''' <summary>
    ''' Device choice is locked while a USB device is connected; the combo entry whose aiDeviceType
    ''' matches the current type is selected.
    ''' </summary>
    Public Sub DevChanged()
        cmbDevice.Enabled = Not PluginMain.USBConnected
        For i As Integer = 0 To (UBound(UCCNCplugin.aiDeviceType))
            If (PluginMain.DeviceType = UCCNCplugin.aiDeviceType(i)) Then
                cmbDevice.SelectedIndex = i
            End If
        Next
        ' Types 33 and 35 label three rows and blank the last two; 65 and 67 use five port names;
        ' 34 and unknown types use line names.
        Select Case (PluginMain.DeviceType)
            Case 33, 35
                lbRow0.Text = "Port A"
                lbRow1.Text = "Port B"
                lbRow2.Text = "Port C"
                lbRow3.Text = ""
                lbRow4.Text = ""
            Case 34
                lbRow0.Text = "Line 0"
                lbRow1.Text = "Line 1"
                lbRow2.Text = "Line 2"
                lbRow3.Text = "Line 3"
                lbRow4.Text = "Line 4"
            Case 65, 67
                lbRow0.Text = "Port A"
                lbRow1.Text = "Port B"
                lbRow2.Text = "Port C"
                lbRow3.Text = "Port D"
                lbRow4.Text = "Port E"
            Case Else
                ' An unknown type leaves no combo entry selected.
                cmbDevice.SelectedIndex = -1
                lbRow0.Text = "Line 0"
                lbRow1.Text = "Line 1"
                lbRow2.Text = "Line 2"
                lbRow3.Text = "Line 3"
                lbRow4.Text = "Line 4"
        End Select
    End Sub

    ''' <summary>
    ''' Copies the shared arrays into the controls, hiding cells whose aBit is False and giving
    ''' tooltips only to cells with a nonzero pin.
    ''' </summary>
    Public Sub LoadFields()
        Dim ID As Integer

        IsLoading = True

        For r As Integer = 0 To (PluginMain.ctrRows - 1)
            For c As Integer = 0 To (PluginMain.ctrCols - 1)
                ID = r * PluginMain.ctrCols + c
                aFields(ID).Value = UCCNCplugin.aUCLED(ID)
                aFields(ID).Visible = UCCNCplugin.aBit(ID)

                ' Column c maps to bit ctrCols-1-c, so column 0 is the most significant: with 8
                ' columns, c = 0 tests 128 and c = 7 tests 1.
                aInvert(ID).Checked = CBool(UCCNCplugin.aUCInvert(r) And (CLng(2 ^ (PluginMain.ctrCols - 1 - c))))
                aInvert(ID).Visible = UCCNCplugin.aBit(ID)

                aFlash(ID).Checked = CBool(UCCNCplugin.aUCFlash(r) And (CLng(2 ^ (PluginMain.ctrCols - 1 - c))))
                aFlash(ID).Visible = UCCNCplugin.aBit(ID)

                If (UCCNCplugin.aUCPin(ID) <> 0) Then
                    ttConfig.SetToolTip(aFields(ID), GetFieldDescription(ID))
                    ttConfig.SetToolTip(aInvert(ID), "Pin " & UCCNCplugin.aUCPin(ID).ToString & " - Invert UCCNC LED")
                    ttConfig.SetToolTip(aFlash(ID), "Pin " & UCCNCplugin.aUCPin(ID).ToString & " - Flash LED when ON")
                Else
                    ttConfig.SetToolTip(aFields(ID), "")
                    ttConfig.SetToolTip(aInvert(ID), "")
                    ttConfig.SetToolTip(aFlash(ID), "")
                End If
            Next
        Next

        cbFullInvert.Checked = PluginMain.FullInvert

        ' The snapshot is taken after the controls are filled, which also clears Changed and the
        ' title marker.
        BackupFields()
        IsLoading = False
    End Sub

    ''' <summary>
    ''' Rebuilds every row of the shared arrays from all controls, not only the sender, so the
    ''' arrays always match the form.
    ''' </summary>
    Private Sub FieldChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i, ID As Integer

        If IsLoading Then
            Exit Sub
        End If

        Changed = True
        ' Removing first keeps exactly one marker however many edits are made.
        Text = Text.Replace(" *", "") & " *"

        i = 0

        Dim cI, cF As Byte
        For rF As Integer = 0 To PluginMain.ctrRows - 1
            cI = 0 : cF = 0
            For cC As Integer = 0 To PluginMain.ctrCols - 1
                ID = rF * PluginMain.ctrCols + cC
                i = CInt(2 ^ (PluginMain.ctrCols - 1 - cC))

                UCCNCplugin.aUCLED(ID) = Convert.ToInt32(aFields(ID).Value)

                ' Convert.ToInt32 of a checked box gives 1, so each checked bit adds its weight:
                ' columns 0 and 7 checked with 8 columns gives 128 + 1 = 129. CByte takes sums up
                ' to 255, which eight columns fill.
                cI = CByte(cI + i * Convert.ToInt32(aInvert(ID).Checked))
                cF = CByte(cF + i * Convert.ToInt32(aFlash(ID).Checked))
            Next
            UCCNCplugin.aUCInvert(rF) = cI
            UCCNCplugin.aUCFlash(rF) = cF
        Next

        ' Check boxes carry no Tag; only an LED field refreshes its tooltip and the plugin's
        ' description for that ID.
        If (TypeOf sender Is NumericUpDown) Then
            Dim fld As NumericUpDown = CType(sender, NumericUpDown)
            ttConfig.SetToolTip(fld, GetFieldDescription(CInt(fld.Tag)))

            PluginMain.SetLEDDescription(CInt(fld.Tag))
        End If
    End Sub

    Private Function GetFieldDescription(ByVal ID As Integer) As String
        Return "Set UCCNC LED ID - Double click to select from list" & vbNewLine & PluginMain.GetLEDDescription(ID)
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveFields()
    End Sub

    ''' <summary>
    ''' Writes to a section named after sDeviceType, one "RowN" key per row of "LED,Invert,Flash"
    ''' triplets taken from the controls; hidden cells are written as "0,N,N". Two cells give e.g.
    ''' "5,Y,N,0,N,N".
    ''' </summary>
    Private Sub SaveFields()
        Dim sValue As String = ""
        Dim ID As Integer

        UC.Writekey("UCCNC_USBLED_config_" & PluginMain.sDeviceType, "FullInvert", CStr(PluginMain.FullInvert))

        For r As Integer = 0 To PluginMain.ctrRows - 1
            sValue = ""
            For c As Integer = 0 To PluginMain.ctrCols - 1
                ID = r * PluginMain.ctrCols + c
                If (UCCNCplugin.aBit(ID)) Then
                    sValue = sValue + aFields(ID).Value.ToString + "," + IIf(aInvert(ID).Checked, "Y", "N") + "," + IIf(aFlash(ID).Checked, "Y", "N") + ","
                Else
                    sValue += "0,N,N,"
                End If
            Next
            ' Drops the trailing comma left by the last triplet.
            sValue = Strings.Left(sValue, Len(sValue) - 1)

            UC.Writekey("UCCNC_USBLED_config_" & PluginMain.sDeviceType, "Row" & r.ToString, sValue)
        Next
        ' Saved values become the new restore point.
        BackupFields()
    End Sub

    ''' <summary>
    ''' Copies the shared arrays and FullInvert into the snapshot, then clears the change marker.
    ''' </summary>
    Private Sub BackupFields()
        Dim ID As Integer

        For r As Integer = 0 To PluginMain.ctrRows - 1
            For c As Integer = 0 To PluginMain.ctrCols - 1
                ID = r * PluginMain.ctrCols + c
                aSaveLED(ID) = UCCNCplugin.aUCLED(ID)
            Next
            aSaveInvert(r) = UCCNCplugin.aUCInvert(r)
            aSaveFlash(r) = UCCNCplugin.aUCFlash(r)
        Next

        bSaveFullInvert = PluginMain.FullInvert

        Changed = False
        Text = Text.Replace(" *", "")
    End Sub

    ''' <summary>
    ''' Puts the snapshot back into the shared arrays only; the controls are not reloaded because
    ''' the form closes right after.
    ''' </summary>
    Private Sub RestoreFields()
        Dim ID As Integer

        For r As Integer = 0 To PluginMain.ctrRows - 1
            For c As Integer = 0 To PluginMain.ctrCols - 1
                ID = r * PluginMain.ctrCols + c
                UCCNCplugin.aUCLED(ID) = aSaveLED(ID)
            Next
            UCCNCplugin.aUCInvert(r) = aSaveInvert(r)
            UCCNCplugin.aUCFlash(r) = aSaveFlash(r)
        Next

        PluginMain.FullInvert = bSaveFullInvert

        PluginMain.SetAllLEDDescriptions()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Declining restores the snapshot, so the unsaved edits already applied to the shared
        ' arrays are undone.
        If Changed Then
            If MsgBox("Save changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                SaveFields()
            Else
                RestoreFields()
            End If
        End If
        PluginMain.bInConfig = False
        UC.Disablejog(False)
        ' Only a position inside the working area is stored, matching the check made on load.
        If Screen.PrimaryScreen.WorkingArea.Contains(Me.Location) Then
            UC.Writekey("UCCNC_USBLED_config", "ConfigWindowPos", Me.Location.X.ToString & "," & Me.Location.Y.ToString)
        End If

        If Screen.PrimaryScreen.WorkingArea.Contains(HelpWindowPos) Then
            UC.Writekey("UCCNC_USBLED_config", "HelpWindowPos", HelpWindowPos.X.ToString & "," & HelpWindowPos.Y.ToString)
        End If

        Me.Close()
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' DevChanged selects the current device type, or no entry (-1) for an unknown one; only a
        ' user's choice of another type is acted on.
        If (FormIsLoading) OrElse (cmbDevice.SelectedIndex = -1) OrElse (UCCNCplugin.aiDeviceType(cmbDevice.SelectedIndex) = PluginMain.DeviceType) Then
            Exit Sub
        End If

        ' Here declining does not restore; the edits stay in the shared arrays when the device
        ' type is switched.
        If Changed Then
            If MsgBox("Save changes?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                SaveFields()
            End If
        End If

        PluginMain.DeviceType = UCCNCplugin.aiDeviceType(cmbDevice.SelectedIndex)
        PluginMain.SetDevice()
    End Sub

    Private Sub cbFullInvert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFullInvert.CheckedChanged
        If IsLoading Then
            Exit Sub
        End If

        Changed = True
        ' Applied to the plugin at once, like the grid edits, and undone by RestoreFields if not
        ' saved.
        PluginMain.FullInvert = cbFullInvert.Checked

        Text = Text.Replace(" *", "") & " *"
    End Sub

    Private Sub FieldDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The sender is the NumericUpDown itself, also under Mono, where the text box's parent is
        ' passed on.
        Dim frm As New HelpLED(sender)
        frm.ShowDialog()
    End Sub

    Private Sub pbInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbInfo.Click
        ' Shown modally, so the configuration form waits until it is closed.
        Dim frm As New About
        frm.ShowDialog()
    End Sub
End Class
