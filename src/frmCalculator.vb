''' <summary>
''' Runs a desk-style calculator. Digit, operator, memory and function buttons, and the keyboard and
''' clipboard handlers that call the same button methods, all act on shared fields: the two operands
''' as text, the pending operator, and flags for starting a new operand, a finished "=" and a locked
''' error state. Results go as raw text to TextPanel, whose TextChanged handler formats them into a
''' plain panel and a digit-grouped panel, only one of which is visible. Arithmetic runs through
''' NewResponse, which picks an Int helper; the helper leaves its answer or an error message in
''' FunctionAns and sets LockCalculator on failure, after which every button handler except C and CE
''' beeps. The memory value, the window position and the theme and grouping menu choices are kept
''' under one HKCU key, read and written through HiveAction.
''' </summary>
Public Class frmCalculator
    Private Modifier As Integer = 0
    Private CalcMemory As Double = 0.0R
    ''' <summary>
    ''' One flag per operator index 0 to 5, in SetFunctionOp's numbering. SetFunctionOp clears all
    ''' six and sets the one for the index it gets; index 100 leaves them all clear.
    ''' </summary>
    Private OpActivated(0 To 5) As Boolean
    ''' <summary>
    ''' The pending operator character from SetFunctionOp. Nothing, the zero Char, means no
    ''' operation is waiting, and both "=" and the next operator test for that.
    ''' </summary>
    Private FunctionOp As Char = Nothing
    ''' <summary>
    ''' Operands are kept as text so each helper can try Decimal before Double. OperandOne is the
    ''' left side and also receives each result, so operations can chain.
    ''' </summary>
    Private OperandOne As String = Nothing
    Private OperandTwo As String = Nothing
    ''' <summary>
    ''' Output slot of the Int helpers, which NewResponse reads back. It holds either a number
    ''' converted to text or an error message such as "Overflow.".
    ''' </summary>
    Private FunctionAns As String = Nothing
    Private FunctionString As String = Nothing
    Private FunctionOpString As String = Nothing
    ''' <summary>
    ''' True after an operator, "=", a function or a memory recall, so the next digit replaces the
    ''' display instead of being appended.
    ''' </summary>
    Private StartNewOperand As Boolean = True
    ''' <summary>
    ''' Set by a failed conversion, an overflow or an invalid input. While True, the display shows
    ''' the message as it stands and only C or CE can clear it.
    ''' </summary>
    Private LockCalculator As Boolean = False
    ''' <summary>
    ''' True right after "=", so a second "=" keeps the old OperandTwo and repeats the operation on
    ''' the new result: 2 + 3 = shows 5, and another = shows 8.
    ''' </summary>
    Private AnsButtonPressed As Boolean = True
    ''' <summary>
    ''' Reads the stored XPThemes flag, defaulting to True when the key has no such value, and only
    ''' then enables visual styles.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").GetValue("XPThemes", True) Then
            Application.EnableVisualStyles()
        End If
    End Sub
    ''' <summary>
    ''' Restores what FormClosing, ButtonMClick and the menu handlers saved. Missing values fall
    ''' back to memory 0, position 0,0, themes on and grouping off.
    ''' </summary>
    Private Sub frmCalculator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        CalcMemory = CDbl(HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").GetValue("CalcMemory", "0"))

        Me.Left = CInt(HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").GetValue("Left", 0))
        Me.Top = CInt(HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").GetValue("Top", 0))
        mnuXPThemes.Checked = CBool(HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").GetValue("XPThemes", 1))
        mnuGroupItems.Checked = CBool(HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").GetValue("GroupItems", 0))
        ' "M" on MemoryState marks a nonzero memory; ButtonMClick repeats the same test after each
        ' change.
        If CalcMemory = 0.0R Then
            MemoryState.Text = ""
        Else
            MemoryState.Text = "M"
        End If
        GroupedTextPanel.Visible = mnuGroupItems.Checked
        NormalTextPanel.Visible = Not mnuGroupItems.Checked
        PanelTextBox.Select()
        TextPanel.Text = "0"
    End Sub
    Private Sub frmCalculator_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A minimized window stands off screen, so the place it had before minimizing is saved.
        Dim SavedBounds As Rectangle = If(Me.WindowState = FormWindowState.Minimized, Me.RestoreBounds, Me.Bounds)
        HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").SetValue("Top", SavedBounds.Top)
        HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").SetValue("Left", SavedBounds.Left)
    End Sub

#Region " MENU ITEM HANDLERS "

    ''' <summary>
    ''' Copies TextPanel's raw text rather than a formatted panel, so group separators are not
    ''' copied.
    ''' </summary>
    Private Sub mnuCopyItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click

        Clipboard.SetDataObject(TextPanel.Text)

    End Sub
    ''' <summary>
    ''' The text is trimmed and upper-cased, and its last two characters may be a command: ":C"
    ''' clears memory and pastes, ":M" pastes and stores to memory, ":P" pastes and runs the
    ''' ButtonMT memory action, ":Q" fully clears and pastes, and ":R" only recalls memory, ignoring
    ''' the rest. For example "12.5:m" becomes "12.5:M", which shows 12.5 and stores it.
    ''' </summary>
    Private Sub mnuPasteItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        Dim sClipboardText As String
        Dim sSpecialFlag As String
        sClipboardText = Clipboard.GetText.Trim.ToUpper
        Application.DoEvents()
        ' As with a typed digit, pasting after "=" drops the finished operator, so the pasted
        ' value starts a new calculation.
        If AnsButtonPressed Then
            FunctionOp = Nothing
        End If
        ' The pasted value counts as typed input, so a following operator or "=" takes it as the
        ' second operand and further digits append to it.
        StartNewOperand = False
        sSpecialFlag = Strings.Right(sClipboardText, 2)
        If sSpecialFlag = ":C" Then
            ButtonMClick(ButtonMC, e)
            PasteClipboard(Mid(sClipboardText, 1, sClipboardText.Length - 2))
        ElseIf sSpecialFlag = ":M" Then
            ' Memory is written only when PasteClipboard returns True, so a negative pasted number
            ' leaves both the display and the memory unchanged.
            If PasteClipboard(Mid(sClipboardText, 1, sClipboardText.Length - 2)) Then
                ButtonMClick(ButtonMS, e)
            End If
        ElseIf sSpecialFlag = ":P" Then
            If PasteClipboard(Mid(sClipboardText, 1, sClipboardText.Length - 2)) Then
                ButtonMClick(ButtonMT, e)
            End If
        ElseIf sSpecialFlag = ":Q" Then
            ButtonCClick(ButtonC, e)
            PasteClipboard(Mid(sClipboardText, 1, sClipboardText.Length - 2))
        ElseIf sSpecialFlag = ":R" Then
            ButtonMClick(ButtonMR, e)
        Else
            PasteClipboard(sClipboardText)
        End If

    End Sub
    ''' <summary>
    ''' Tries Decimal first so ordinary numbers keep every digit, then Double for values outside
    ''' Decimal's range such as "1E+40". Text that is no number at all shows 0 and still returns
    ''' True. A negative number passes neither test and returns False without touching the display.
    ''' </summary>
    Private Function PasteClipboard(ByVal sClipboardString As String) As Boolean
        Try
            If CDec(sClipboardString) >= 0 Then
                TextPanel.Text = CDec(sClipboardString)
                Return True
            End If
        Catch
            Try
                If CDbl(sClipboardString) >= 0 Then
                    TextPanel.Text = CDbl(sClipboardString)
                    Return True
                End If
            Catch
                TextPanel.Text = 0
                Return True
            End Try
        End Try

    End Function
    ''' <summary>
    ''' The new visual style state applies at once. The stored flag is 1 or 0: CInt(True) is -1 in
    ''' Visual Basic and Math.Abs turns it into 1, which Sub New and Load read back.
    ''' </summary>
    Private Sub mnuXPThemes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuXPThemes.Click


        If mnuXPThemes.Checked Then
            Application.VisualStyleState = VisualStyles.VisualStyleState.ClientAndNonClientAreasEnabled
        Else
            Application.VisualStyleState = VisualStyles.VisualStyleState.NoneEnabled
        End If
        HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").SetValue("XPThemes", Math.Abs(CInt(mnuXPThemes.Checked)))

    End Sub

    ''' <summary>
    ''' Shows either the grouped or the plain panel, never both, and stores the choice as 1 or 0 in
    ''' the same way as the themes item.
    ''' </summary>
    Private Sub mnuGroupItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupItems.Click

        GroupedTextPanel.Visible = mnuGroupItems.Checked
        NormalTextPanel.Visible = Not mnuGroupItems.Checked
        HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").SetValue("GroupItems", Math.Abs(CInt(mnuGroupItems.Checked)))

    End Sub
    ''' <summary>
    ''' When CalcHelpFile exists, the shell opens it with its associated program; otherwise a
    ''' warning says it is missing.
    ''' </summary>
    Private Sub mnuContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContents.Click

        Application.DoEvents()
        If FileIO.FileSystem.FileExists(CalcHelpFile) Then
            System.Diagnostics.Process.Start(CalcHelpFile)
        ElseIf Not FileIO.FileSystem.FileExists(CalcHelpFile) Then
            MsgBox("The contents help file was not found.  Please check if it exists in the installation folder.", MsgBoxStyle.Exclamation, "Welvitec Basic Calculator Help")
        Else
            MsgBox("There is no help associated with this application.", MsgBoxStyle.Exclamation, "Welvitec Basic Calculator Help")
        End If
    End Sub
    Private Sub mnuSendFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSendFeedback.Click

        Application.DoEvents()
        ' Process.Start hands a mailto URI to the system's default mail handler.
        System.Diagnostics.Process.Start("mailto:author@vendor.example; author@partner.example;")

    End Sub
    Private Sub mnuWebVisit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebVisit.Click

        Application.DoEvents()
        System.Diagnostics.Process.Start("http://www.vendor.example/support/")

    End Sub
    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click

        Application.DoEvents()
        DialogResult = frmAbout.ShowDialog

    End Sub
#End Region

#Region " KEYSTROKE HANDLERS "

    ''' <summary>
    ''' Key codes map to buttons. Ctrl with L, R, M or P runs MC, MR, MS and the ButtonMT memory
    ''' action. Without Ctrl or Alt, F9 flips the sign, Backspace deletes, Escape is a full clear
    ''' through ButtonC, Delete clears only the entry through ButtonCE, and Enter is "=". P, L, R
    ''' and Y run pi, log, 1/x and x-root, and the keypad operators and decimal key go to their
    ''' buttons.
    ''' </summary>
    Private Sub frmCalculator_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.Modifiers
            Case Keys.Control
                If e.Modifiers <> Keys.Alt And e.Modifiers <> Keys.Shift Then
                    Select Case e.KeyCode
                        Case Keys.L
                            ButtonMClick(ButtonMC, e)
                        Case Keys.R
                            ButtonMClick(ButtonMR, e)
                        Case Keys.M
                            ButtonMClick(ButtonMS, e)
                        Case Keys.P
                            ButtonMClick(ButtonMT, e)
                    End Select
                End If
            Case Else
                If e.Modifiers <> Keys.Alt And e.Modifiers <> Keys.Control Then
                    Select Case e.KeyCode
                        Case Keys.F9
                            ButtonSgnClick(ButtonSgn, e)
                        Case Keys.Back
                            ButtonBSClick(ButtonBS, e)
                        Case Keys.Escape
                            ButtonCClick(ButtonC, e)
                        Case Keys.Delete
                            ButtonCClick(ButtonCE, e)
                        Case Keys.Enter
                            ButtonAnsClick(ButtonAns, e)
                        Case Keys.P
                            ButtonExtClick(ButtonPI, e)
                        Case Keys.L
                            ButtonExtClick(ButtonLog, e)
                        Case Keys.R
                            ButtonExtClick(ButtonFraction, e)
                        Case Keys.Y
                            ButtonOClick(ButtonXR, e)
                        Case Keys.Add
                            ButtonOClick(ButtonAdd, e)
                        Case Keys.Divide
                            ButtonOClick(ButtonDivide, e)
                        Case Keys.Multiply
                            ButtonOClick(ButtonMultiply, e)
                        Case Keys.Subtract
                            ButtonOClick(ButtonSubtract, e)
                        Case Keys.Decimal
                            ButtonDecimalClick(ButtonDec, e)
                    End Select
                    ' Digits are taken only without Shift, because shifted digit keys type symbols
                    ' such as "^", "@", "%" and "*" on common layouts, and KeyPress maps those
                    ' instead.
                    If e.Modifiers <> Keys.Shift Then
                        Select Case e.KeyCode
                            Case Keys.NumPad0, Keys.D0
                                ButtonNumericClick(Button0, e)
                            Case Keys.NumPad1, Keys.D1
                                ButtonNumericClick(Button1, e)
                            Case Keys.NumPad2, Keys.D2
                                ButtonNumericClick(Button2, e)
                            Case Keys.NumPad3, Keys.D3
                                ButtonNumericClick(Button3, e)
                            Case Keys.NumPad4, Keys.D4
                                ButtonNumericClick(Button4, e)
                            Case Keys.NumPad5, Keys.D5
                                ButtonNumericClick(Button5, e)
                            Case Keys.NumPad6, Keys.D6
                                ButtonNumericClick(Button6, e)
                            Case Keys.NumPad7, Keys.D7
                                ButtonNumericClick(Button7, e)
                            Case Keys.NumPad8, Keys.D8
                                ButtonNumericClick(Button8, e)
                            Case Keys.NumPad9, Keys.D9
                                ButtonNumericClick(Button9, e)
                        End Select
                    End If
                End If
        End Select
        ' Handled does not stop KeyPress from being raised, so a keypad "+", "*" or "." reaches
        ' its button twice. The second call is harmless: after the operator StartNewOperand is
        ' already True, and a point is added only when the text has none.
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Maps typed characters, which follow the keyboard layout, so "^", "@", "=" and "%" work
    ''' wherever Shift is needed to type them. "@" runs the square root and "%" the percent
    ''' function.
    ''' </summary>
    Private Sub frmCalculator_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case "^"
                ButtonOClick(ButtonPW, e)
            Case "+"
                ButtonOClick(ButtonAdd, e)
            Case "@"
                ButtonExtClick(ButtonSR, e)
            Case "="
                ButtonAnsClick(ButtonAns, e)
            Case "*"
                ButtonOClick(ButtonMultiply, e)
            Case "%"
                ButtonExtClick(ButtonPercent, e)
            Case "."
                ButtonDecimalClick(ButtonDec, e)
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Formats TextPanel's raw value for both display panels with up to 28 decimal places, plain in
    ''' one and grouped in the other. For example 1234.5 shows as "1234.5" and "1,234.5", with
    ''' separators following the current culture.
    ''' </summary>
    Private Sub TextPanel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextPanel.TextChanged
        Dim sStaticString As String
        sStaticString = StrDup(28, "#")

        ' Exponent text such as "1E+40", and error messages while locked, are copied as they stand
        ' instead of being formatted.
        If InStr(TextPanel.Text.ToUpper, "E+") > 0 Or LockCalculator Then
            NormalTextPanel.Text = TextPanel.Text
            GroupedTextPanel.Text = TextPanel.Text
            Exit Sub
        End If

        Try
            NormalTextPanel.Text = Format(CDec(TextPanel.Text), "###0." & sStaticString)
            GroupedTextPanel.Text = Format(CDec(TextPanel.Text), "#,##0." & sStaticString)
        Catch
            Try
                NormalTextPanel.Text = Format(CDec(TextPanel.Text), "###0." & sStaticString)
                GroupedTextPanel.Text = Format(CDec(TextPanel.Text), "#,##0." & sStaticString)
            Catch
                ' Text that cannot become a Decimal here locks the calculator and shows
                ' "Overflow." in both panels.
                LockCalculator = True
                NormalTextPanel.Text = "Overflow."
                GroupedTextPanel.Text = "Overflow."
                Exit Sub
            End Try
        End Try

        ' The format gives no point for whole numbers, so one is appended: 12 shows as "12.".
        If InStr(NormalTextPanel.Text, ".") = 0 Then
            NormalTextPanel.Text = NormalTextPanel.Text & "."
        End If
        If InStr(GroupedTextPanel.Text, ".") = 0 Then
            GroupedTextPanel.Text = GroupedTextPanel.Text & "."
        End If
    End Sub
    Private Sub ButtonMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonSR.MouseUp, ButtonPercent.MouseUp, _
            ButtonMultiply.MouseUp, ButtonDivide.MouseUp, ButtonAdd.MouseUp, ButtonSubtract.MouseUp, ButtonDec.MouseUp, ButtonMC.MouseUp, ButtonMS.MouseUp, _
            ButtonMT.MouseUp, ButtonMR.MouseUp, ButtonAns.MouseUp, ButtonFraction.MouseUp, Button0.MouseUp, Button1.MouseUp, Button2.MouseUp, Button3.MouseUp, _
            Button4.MouseUp, Button5.MouseUp, Button6.MouseUp, Button7.MouseUp, Button8.MouseUp, Button9.MouseUp, _
             ButtonSgn.MouseUp, ButtonBS.MouseUp, ButtonC.MouseUp, ButtonCE.MouseUp, ButtonPI.MouseUp, ButtonLog.MouseUp, ButtonPW.MouseUp, ButtonXR.MouseUp

        ' A left click hands focus back to PanelTextBox, as Load does, so focus does not stay on
        ' the clicked button.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            PanelTextBox.Select()
        End If

        ' A right click records the button in InputButton and its Tag in ButtonID before
        ' ContextMenuItems opens beneath it.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            '#####################################################################
            'THIS BLOCK DETERMINES WHAT CONTEXT MENU DOES:
            InputButton = sender
            ButtonID = InputButton.Tag
            ContextMenuItems.Show(InputButton, ButtonPanel.Left, InputButton.Height)
            '#####################################################################
        End If
    End Sub
    Private Sub LableMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MemoryState.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            PanelTextBox.Select()
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The memory indicator is a label with no button Tag, so it uses the fixed ID "MD".
            ButtonID = "MD"
            ContextMenuItems.Show(MemoryState, ButtonMC.Left, ButtonCE.Height)
        End If

    End Sub

#Region " BUTTON HANDLERS "

    Private Sub ButtonNumericClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button0.Click, Button1.Click, Button2.Click, Button3.Click, Button4.Click, _
    Button5.Click, Button6.Click, Button7.Click, Button8.Click, Button9.Click

        Dim btnTemp As Button
        btnTemp = sender
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        ' A number begun after "=" starts a new calculation, so the finished one's operator is
        ' dropped.
        If AnsButtonPressed Then
            FunctionOp = Nothing
        End If
        AnsButtonPressed = False
        ' The first digit after an operator, "=" or a function replaces the display and is also
        ' taken as OperandTwo.
        If StartNewOperand Then
            TextPanel.Text = btnTemp.Text
            OperandTwo = TextPanel.Text
            StartNewOperand = False
        Else
            ' At most 28 digits are accepted, matching the 28 decimal places in TextChanged's
            ' format. NumTextLength counts digits only, so a sign or point does not use up the
            ' limit.
            If NumTextLength(TextPanel.Text) = 28 Then
                Exit Sub
            End If
            OperandTwo = "0"
            ' Case 0 is compared as the text "0", so 0 followed by 7 gives 7, not 07, while "0."
            ' followed by 5 gives 0.5.
            Select Case TextPanel.Text
                Case 0
                    TextPanel.Text = btnTemp.Text
                Case Else
                    TextPanel.Text &= btnTemp.Text
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Operator buttons. The caption picks an index 0 to 5 for SetFunctionOp, where "x√y" is 4 and
    ''' "x^y" is 5.
    ''' </summary>
    Private Sub ButtonOClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPW.Click, ButtonXR.Click, ButtonAdd.Click, ButtonSubtract.Click, _
    ButtonDivide.Click, ButtonMultiply.Click

        Dim btnTemp As Button
        Dim tmpFunctionIndex As Byte
        Dim tmpFunctionOp As Char = Nothing
        btnTemp = sender
        tmpFunctionIndex = 0
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        If btnTemp.Text = "+" Then
            tmpFunctionIndex = 0
        End If
        If btnTemp.Text = "-" Then
            tmpFunctionIndex = 1
        End If
        If btnTemp.Text = "*" Then
            tmpFunctionIndex = 2
        End If
        If btnTemp.Text = "/" Then
            tmpFunctionIndex = 3
        End If
        If btnTemp.Text = "x√y" Then
            tmpFunctionIndex = 4
        End If
        If btnTemp.Text = "x^y" Then
            tmpFunctionIndex = 5
        End If
        ' Skips the press while that operator's flag is set; this method clears the flags again at
        ' its end with SetFunctionOp(100).
        If OpActivated(tmpFunctionIndex) Then
            Exit Sub
        End If
        tmpFunctionOp = SetFunctionOp(tmpFunctionIndex)
        ' With no pending operator the display simply becomes the left operand. A root index of 0
        ' is refused at once, because x√y raises y to 1/x.
        If FunctionOp = Nothing Then
            OperandOne = TextPanel.Text
            OperandTwo = Nothing
            If CDbl(OperandOne) = 0 And tmpFunctionIndex = 4 Then
                LockCalculator = True
                TextPanel.Text = "Invalid input for function."
                Exit Sub
            End If
        Else
            'IF SEC-OP NOT PRESSED YET THEN GET SECOP FROM PANEL
            If StartNewOperand = False Then
                ' A new operand was typed, so the pending operation runs first and its result
                ' becomes the left operand: 2 + 3 * shows 5, and then 4 = gives 20.
                OperandTwo = TextPanel.Text
                TextPanel.Text = NewResponse(OperandOne, OperandTwo, FunctionOp)
                OperandOne = TextPanel.Text
            Else
                If FunctionOp <> Nothing Then
                    OperandTwo = Nothing
                End If
                ' No operand was typed since the last operator, so the new operator just replaces
                ' it: 2 + - 3 = gives -1.
                OperandOne = TextPanel.Text
            End If
        End If
        ' The operator is stored only after the chained evaluation above, which still needed the
        ' previous one.
        FunctionOp = tmpFunctionOp
        AnsButtonPressed = False
        StartNewOperand = True
        FunctionAns = Nothing
        SetFunctionOp(100)
    End Sub
    ''' <summary>
    ''' Backspace edits only an operand being typed; after an operator or "=", the shown result is
    ''' left alone. The Decimal round trip drops a trailing point: "12.5" becomes "12." and then 12.
    ''' A single digit becomes 0, and "-7" leaves "-", which fails CDec and also gives 0.
    ''' </summary>
    Private Sub ButtonBSClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonBS.Click
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        If StartNewOperand Then
            Exit Sub
        End If
        AnsButtonPressed = False
        If Mid(TextPanel.Text, 1, TextPanel.Text.Length - 1).Length = 0 Then
            TextPanel.Text = 0
        Else
            Try
                TextPanel.Text = CDec(Mid(TextPanel.Text, 1, TextPanel.Text.Length - 1))
            Catch
                TextPanel.Text = 0
            End Try
        End If
    End Sub
    ''' <summary>
    ''' After an operator or "=", the point starts a fresh "0." operand. A second point is ignored
    ''' because the text already contains one.
    ''' </summary>
    Private Sub ButtonDecimalClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDec.Click
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        If AnsButtonPressed Then
            FunctionOp = Nothing
        End If
        If StartNewOperand Then
            TextPanel.Text = "0."
            StartNewOperand = False
        End If
        If InStr(TextPanel.Text, ".") = 0 Then
            TextPanel.Text &= "."
        End If
        SetFunctionOp(100)
        AnsButtonPressed = False
    End Sub
    ''' <summary>
    ''' Flips the sign by multiplying by -1 through NewResponse, which keeps Decimal precision. When
    ''' a new operand is due, the display is first reset to 0, so the result is 0.
    ''' </summary>
    Private Sub ButtonSgnClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSgn.Click
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        If StartNewOperand Then
            TextPanel.Text = 0
        End If
        TextPanel.Text = NewResponse(TextPanel.Text, "-1", "*")
        AnsButtonPressed = False
        SetFunctionOp(100)
    End Sub
    ''' <summary>
    ''' Both captions unlock the calculator and reset the display to 0. CE stops there and keeps the
    ''' pending operation; C also forgets both operands, the answer and the operator.
    ''' </summary>
    Private Sub ButtonCClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCE.Click, ButtonC.Click
        Dim btnTemp As Button
        btnTemp = sender
        LockCalculator = False
        TextPanel.Text = "0"
        Select Case btnTemp.Text
            Case "C"
                OperandOne = Nothing
                OperandTwo = Nothing
                FunctionAns = Nothing
                StartNewOperand = True
                AnsButtonPressed = False
                FunctionString = Nothing
                ' SetFunctionOp(100) clears every flag and returns the zero Char, which the
                ' FunctionOp = Nothing tests treat as no operator.
                FunctionOp = SetFunctionOp(100)
        End Select
    End Sub
    ''' <summary>
    ''' Acts on the caption: MC zeroes memory, MS stores the display, MR recalls it and "M+" adds
    ''' the display to it. A display that cannot become a Double locks the calculator.
    ''' </summary>
    Private Sub ButtonMClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonMC.Click, ButtonMS.Click, _
    ButtonMT.Click, ButtonMR.Click
        Dim btnTemp As Button
        btnTemp = sender
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        AnsButtonPressed = False
        Select Case btnTemp.Text
            Case "MC"
                CalcMemory = 0.0R
            Case "MS"
                Try
                    CalcMemory = CDbl(TextPanel.Text)
                Catch
                    LockCalculator = True
                    TextPanel.Text = "Memory store overflow."
                End Try
            Case "MR"
                ' Recall returns before the save below because memory is unchanged. A new operand
                ' follows, so typing replaces the recalled number while an operator or "=" uses
                ' it.
                TextPanel.Text = CalcMemory
                StartNewOperand = True
                SetFunctionOp(100)
                FunctionAns = False
                Exit Sub
            Case "M+"
                Try
                    CalcMemory += CDbl(TextPanel.Text)
                Catch
                    LockCalculator = True
                    TextPanel.Text = "Memory store overflow."
                End Try
        End Select
        ' Every change, including MC, is saved at once under the settings key, which Load reads
        ' back on the next start.
        HiveAction("HKCU", "Software\Welvitec\CSCalc\1.0").SetValue("CalcMemory", CalcMemory)

        If CalcMemory = 0.0R Then
            MemoryState.Text = ""
        Else
            MemoryState.Text = "M"
        End If

    End Sub
    Private Sub ButtonAnsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAns.Click
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        ' With no pending operator, "=" only fixes the display as the left operand and marks the
        ' answer as done.
        If FunctionOp = Nothing Then
            StartNewOperand = True
            AnsButtonPressed = True
            OperandOne = TextPanel.Text
            Exit Sub
        End If
        ' Only the first press reads the second operand from the display; later presses reuse it.
        If Not AnsButtonPressed Then
            OperandTwo = TextPanel.Text
        End If
        Dim tmpFunctionAns As String = NewResponse(OperandOne, OperandTwo, FunctionOp).ToUpper

        ' Double arithmetic does not throw on overflow but gives infinity, whose text is caught
        ' here: 10 x^y 400 = shows "Overflow." and locks.
        If tmpFunctionAns = "INFINITY" Then
            LockCalculator = True
            TextPanel.Text = "Overflow."
        Else
            TextPanel.Text = tmpFunctionAns
            FunctionAns = tmpFunctionAns
            OperandOne = tmpFunctionAns
        End If
        AnsButtonPressed = True
        StartNewOperand = True
        Call SetFunctionOp(100)
    End Sub
    ''' <summary>
    ''' Single-operand functions replace the display, and all except percent then start a new
    ''' operand.
    ''' </summary>
    Private Sub ButtonExtClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSR.Click, ButtonPercent.Click, ButtonFraction.Click, _
    ButtonPI.Click, ButtonLog.Click

        Dim btnTemp As Button
        btnTemp = sender
        If LockCalculator Then
            Beep()
            Exit Sub
        End If
        Select Case btnTemp.Text
            Case "sqrt"
                ' Square root is computed as y^0.5 through intPowRaise, so a negative display is
                ' refused as invalid input.
                TextPanel.Text = NewResponse(TextPanel.Text, "0.5", "^")
                StartNewOperand = True
            Case "log"
                Try
                    ' Values below 1 are refused, including those between 0 and 1. Text that is
                    ' not a Decimal lands in the Catch with the same message.
                    If CDec(TextPanel.Text) < 1 Then
                        LockCalculator = True
                        TextPanel.Text = "Invalid input for function."
                        Exit Sub
                    End If
                    TextPanel.Text = Math.Log10(CDbl(TextPanel.Text))
                    StartNewOperand = True
                Catch
                    LockCalculator = True
                    TextPanel.Text = "Invalid input for function."
                End Try
            Case "pi"
                TextPanel.Text = Math.PI
                StartNewOperand = True
            Case "1/x"
                ' 1/x goes through IntDivision, so a display of 0 locks with "Cannot divide by
                ' zero.".
                TextPanel.Text = NewResponse("1", TextPanel.Text, "/")
                StartNewOperand = True
            Case "%"
                ' Percent treats the display as a percentage of the left operand and keeps the
                ' result as the second operand: 200 + 10 % shows 20, and = then gives 220. With no
                ' left operand, NewResponse gives 0.
                OperandTwo = NewResponse(TextPanel.Text, "100", "/")
                TextPanel.Text = NewResponse(OperandOne, OperandTwo, "*")
                OperandTwo = TextPanel.Text
        End Select
        SetFunctionOp(100)
        AnsButtonPressed = False
    End Sub

#End Region

    ''' <summary>
    ''' Counts only the characters 0 to 9 (ASCII 48 to 57), so "-12.5" gives 3. A Byte is enough for
    ''' the 28-digit limit this count guards.
    ''' </summary>
    Private Function NumTextLength(ByVal NumText As String) As Byte
        Dim sNumText As String
        Dim INT_INDEX As Byte
        Dim INT_ASCII As Integer
        sNumText = Space(0)
        For INT_INDEX = 1 To NumText.Trim.Length
            INT_ASCII = Asc(Mid(NumText, INT_INDEX, 1))
            If INT_ASCII >= 48 AndAlso INT_ASCII <= 57 Then
                sNumText &= Mid(NumText, INT_INDEX, 1)
            End If
        Next
        NumTextLength = sNumText.Length

    End Function
    ''' <summary>
    ''' Both operands must be present, or the answer is "0"; in Visual Basic an empty string also
    ''' equals Nothing here. The chosen helper stores its result or error message in the FunctionAns
    ''' field, which is returned, so each call that reaches a helper overwrites that field.
    ''' </summary>
    Private Function NewResponse(ByVal sOperandOne As String, ByVal sOperandTwo As String, ByVal sOperator As Char) As String

        If sOperandOne = Nothing Then
            NewResponse = 0
            Exit Function
        End If
        If sOperandTwo = Nothing Then
            NewResponse = 0
            Exit Function
        End If
        If sOperator = "+" Then
            Call IntAddition(sOperandOne, sOperandTwo)
        End If
        If sOperator = "-" Then
            Call IntSubtraction(sOperandOne, sOperandTwo)
        End If
        If sOperator = "*" Then
            Call IntMultiplication(sOperandOne, sOperandTwo)
        End If
        If sOperator = "/" Then
            Call IntDivision(sOperandOne, sOperandTwo)
        End If
        If sOperator = "^" Then
            Call intPowRaise(sOperandOne, sOperandTwo)
        End If
        If sOperator = "√" Then
            Call IntXroot(sOperandOne, sOperandTwo)
        End If
        NewResponse = FunctionAns

    End Function

    ''' <summary>
    ''' Maps an index to its operator: 0 "+", 1 "-", 2 "*", 3 "/", 4 "√" for x√y and 5 "^" for x^y.
    ''' All six flags are cleared first, so any other index, such as the 100 used throughout, leaves
    ''' them clear and returns the zero Char.
    ''' </summary>
    Private Function SetFunctionOp(ByVal sIndex As Byte) As Char
        OpActivated(0) = False
        OpActivated(1) = False
        OpActivated(2) = False
        OpActivated(3) = False
        OpActivated(4) = False
        OpActivated(5) = False


        If sIndex = 0 Then
            OpActivated(0) = True
            SetFunctionOp = "+"
            Exit Function
        End If
        If sIndex = 1 Then
            OpActivated(1) = True
            SetFunctionOp = "-"
            Exit Function
        End If
        If sIndex = 2 Then
            OpActivated(2) = True
            SetFunctionOp = "*"
            Exit Function
        End If
        If sIndex = 3 Then
            OpActivated(3) = True
            SetFunctionOp = "/"
            Exit Function
        End If
        If sIndex = 4 Then
            OpActivated(4) = True
            SetFunctionOp = "√"
            Exit Function
        End If
        If sIndex = 5 Then
            OpActivated(5) = True
            SetFunctionOp = "^"
            Exit Function
        End If
    End Function

    'OVERFLOW ERROR HANDLING OF THESE FUNCTION MODULES IS LARGELY DONE BY FAILED VARIABLE TYPE CONVERSIONS
    Private Function IntAddition(ByVal FirstNum As String, ByVal SecondNum As String) As Boolean

        ' Decimal is tried first so decimal fractions stay exact, 0.1 + 0.2 giving 0.3. Values
        ' beyond Decimal's range of about 7.9E28 get the Double retry, and only if that conversion
        ' also throws does the answer become "Overflow." with the calculator locked.
        Try
            FunctionAns = CDec(FirstNum) + CDec(SecondNum)
            Return True
        Catch
            Try
                FunctionAns = CDbl(FirstNum) + CDbl(SecondNum)
                Return True
            Catch
                FunctionAns = "Overflow."
                LockCalculator = True
                Return False
            End Try
        End Try

    End Function
    Private Function IntSubtraction(ByVal FirstNum As String, ByVal SecondNum As String) As Boolean

        ' Same Decimal-then-Double order as IntAddition.
        Try
            FunctionAns = CDec(FirstNum) - CDec(SecondNum)
            Return True
        Catch
            Try
                FunctionAns = CDbl(FirstNum) - CDbl(SecondNum)
                Return True
            Catch
                FunctionAns = "Overflow."
                LockCalculator = True
                Return False
            End Try
        End Try

    End Function
    Private Function IntMultiplication(ByVal FirstNum As String, ByVal SecondNum As String) As Boolean

        ' Products too large for Decimal fall back to Double: 10^14 times 10^15 gives "1E+29",
        ' which TextChanged shows unformatted.
        Try
            FunctionAns = CDec(FirstNum) * CDec(SecondNum)
            Return True
        Catch
            Try
                FunctionAns = CDbl(FirstNum) * CDbl(SecondNum)
                Return True
            Catch
                FunctionAns = "Overflow."
                LockCalculator = True
                Return False
            End Try
        End Try

    End Function
    ''' <summary>
    ''' The denominator is checked as a Decimal first, so 0 and values beyond Decimal's range stop
    ''' with their own messages before any division.
    ''' </summary>
    Private Function IntDivision(ByVal FirstNum As String, ByVal SecondNum As String) As Boolean

        Try
            If CDec(SecondNum) = 0 Then
                FunctionAns = "Cannot divide by zero."
                LockCalculator = True
                Return False
            End If
        Catch
            FunctionAns = "Denominator is too large."
            LockCalculator = True
            Return False
        End Try
        ' Decimal division keeps 28 digits, 1 / 3 giving 0.3333333333333333333333333333. A Decimal
        ' overflow, such as a huge number over a tiny one, falls back to Double.
        Try
            FunctionAns = CDec(FirstNum) / CDec(SecondNum)
            Return True
        Catch
            Try
                FunctionAns = CDbl(FirstNum) / CDbl(SecondNum)
                Return True
            Catch
                FunctionAns = "Underrun."
                LockCalculator = True
                Return False
            End Try
        End Try

    End Function
    ''' <summary>
    ''' Computes the x-th root of y as y raised to 1/x, where FirstNum is x (the left operand) and
    ''' SecondNum is y: 3 x√y 8 = gives about 2. A root index of 0 or below is refused. The
    ''' reciprocal comes from NewResponse, which overwrites FunctionAns before the final result is
    ''' written.
    ''' </summary>
    Private Function IntXroot(ByVal FirstNum As String, ByVal SecondNum As String) As Boolean
        Try
            If CDec(FirstNum) <= 0 Then
                FunctionAns = "Invalid input for function."
                LockCalculator = True
                Return False
            End If
        Catch
            FunctionAns = "The X value is too large."
            LockCalculator = True
            Return False
        End Try
        Try
            FunctionAns = Math.Pow(Convert.ToDouble(CDec(SecondNum)), Convert.ToDouble(CDec(NewResponse("1", FirstNum, "/"))))
            Return True
        Catch
            Try
                FunctionAns = Math.Pow(CDbl(SecondNum), CDbl(NewResponse("1", FirstNum, "/")))
                Return True
            Catch
                FunctionAns = "Underrun."
                LockCalculator = True
                Return False
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Raises FirstNum to SecondNum with Math.Pow. A negative base with a fractional exponent is
    ''' refused: -8 ^ 0.5 is invalid, while -2 ^ 3 gives -8. Overflow does not throw here; Math.Pow
    ''' returns infinity, which ButtonAnsClick turns into "Overflow.".
    ''' </summary>
    Private Function intPowRaise(ByVal FirstNum As String, ByVal SecondNum As String) As Boolean
        If CDbl(FirstNum) < 0 And Fix(CDbl(SecondNum)) <> CDbl(SecondNum) Then
            FunctionAns = "Invalid input for function."
            LockCalculator = True
            Return False
        End If
        Try
            FunctionAns = Math.Pow(CDbl(FirstNum), CDbl(SecondNum))
            Return True
        Catch
            FunctionAns = "Overflow."
            LockCalculator = True
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Opens frmHintPanel with Show, so the calculator stays usable while it is open.
    ''' </summary>
    Private Sub ContextClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWhatsThis.Click
        frmHintPanel.Show()
    End Sub
End Class
