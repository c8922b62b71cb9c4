Imports System.Reflection

''' <summary>
''' Drives frmCalculator as its user does: buttons, keys and menu items on a shown form. Each test
''' puts the settings key back as it found it.
''' </summary>
Public Class CalculatorTests
    Implements IDisposable

    ''' <summary>
    ''' The key under the current user's hive that frmCalculator reads when shown and writes to, and
    ''' that the tests read back through HiveAction to check what the form saved.
    ''' </summary>
    Private Const SettingsKey As String = "Software\Welvitec\CSCalc\1.0"
    ''' <summary>
    ''' A copy of every value under the key as the constructor found it, so that Dispose can put the
    ''' user's own settings back after the test.
    ''' </summary>
    Private ReadOnly SavedSettings As New Dictionary(Of String, Object)
    ''' <summary>
    ''' This decides what Dispose does: when true, it restores the key's values; when false, it
    ''' deletes the key the test caused to be created.
    ''' </summary>
    Private ReadOnly KeyExisted As Boolean
    ''' <summary>
    ''' This decides how far the deletion reaches when the settings key was absent. If the parent
    ''' existed, only the settings key goes. If not, the whole parent tree goes too.
    ''' </summary>
    Private ReadOnly VendorKeyExisted As Boolean
    Private ReadOnly Calc As frmCalculator

    Public Sub New()
        ' OpenSubKey without a write flag opens the key read-only and gives Nothing when it is
        ' missing. It is read before any frmCalculator exists, so values a form writes are not
        ' taken for the user's.
        Dim Settings = My.Computer.Registry.CurrentUser.OpenSubKey(SettingsKey)
        KeyExisted = Settings IsNot Nothing
        VendorKeyExisted = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Welvitec") IsNot Nothing
        If KeyExisted Then
            For Each Name In Settings.GetValueNames()
                SavedSettings(Name) = Settings.GetValue(Name)
            Next
        End If
        ' Each test gets its own shown form, so Load has run and the stored settings are applied
        ' before the first button or key.
        Calc = New frmCalculator
        Calc.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is closed first because closing writes its position. Those writes then land
        ' before the key is restored or deleted, and are undone with the rest.
        Calc.Close()
        If Not KeyExisted Then
            My.Computer.Registry.CurrentUser.DeleteSubKeyTree(If(VendorKeyExisted, SettingsKey, "Software\Welvitec"))
            Exit Sub
        End If
        ' HiveAction opens the key for writing, which SetValue and DeleteValue need.
        Dim Settings = HiveAction("HKCU", SettingsKey)
        ' A name found in the snapshot gets its saved value back. A name the test added is
        ' deleted. So a changed Left, Top or CalcMemory returns to what the user had.
        For Each Name In Settings.GetValueNames()
            If SavedSettings.ContainsKey(Name) Then
                Settings.SetValue(Name, SavedSettings(Name))
            Else
                Settings.DeleteValue(Name)
            End If
        Next
    End Sub

    Private ReadOnly Property Display As String
        Get
            ' This reads the visible normal panel, which shows a whole number with a trailing
            ' point ("42."). TextPanel holds the raw entry instead ("7", "12.5").
            Return Calc.NormalTextPanel.Text
        End Get
    End Property

    ''' <summary>
    ''' The buttons are clicked in the order given, so one call reads as a key sequence: 1, 2, +, 3,
    ''' 0, = gives "42.".
    ''' </summary>
    Private Sub Click(ByVal ParamArray Buttons() As Button)
        For Each Button In Buttons
            Button.PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' Raises the form's own KeyDown event, as a key pressed on the calculator does.
    ''' </summary>
    Private Sub Press(ByVal ParamArray KeyCodes() As Keys)
        For Each KeyCode In KeyCodes
            ' A value such as Keys.Control Or Keys.R reaches the handler as Ctrl+R, because
            ' KeyEventArgs splits the value into a key code and its modifiers.
            Raise(Calc, "OnKeyDown", New KeyEventArgs(KeyCode))
        Next
    End Sub

    ''' <summary>
    ''' Raises the form's own KeyPress event for each character typed.
    ''' </summary>
    Private Sub Type(ByVal Characters As String)
        For Each Character In Characters
            ' Operator characters such as "*", "=", "^" and "@" are sent through KeyPress, while
            ' digits, Enter and letters go through KeyDown in Press.
            Raise(Calc, "OnKeyPress", New KeyPressEventArgs(Character))
        Next
    End Sub

    ''' <summary>
    ''' Puts the text on the clipboard and chooses Edit > Paste.
    ''' </summary>
    Private Sub Paste(ByVal Text As String)
        ' Clipboard access needs the test thread to run in a single-threaded apartment.
        Clipboard.SetText(Text)
        Calc.mnuPaste.PerformClick()
    End Sub

    Private Shared Sub Raise(ByVal Target As Control, ByVal OnEvent As String, ByVal Args As EventArgs)
        ' The protected On... methods are looked up on Control by name, which needs NonPublic and
        ' Instance. Invoking one runs the control's own handlers with no real input or focus. A
        ' handler's exception comes back wrapped in TargetInvocationException.
        GetType(Control).GetMethod(OnEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
    End Sub

    ''' <summary>
    ''' Runs an action that may open a modal window, and returns that window, closed again, or
    ''' Nothing when none opened.
    ''' </summary>
    Private Shared Function ModalWindow(ByVal Open As Action) As Form
        Dim Shown As Form = Nothing
        ' A Windows Forms timer ticks only while a message loop runs. A modal dialog runs one, so
        ' the tick fires inside Open about 200 ms after the window appears.
        Dim Watch As New Timer With {.Interval = 200}
        AddHandler Watch.Tick, Sub()
                                   ' Stopping first keeps a second tick from closing a further
                                   ' form, such as the calculator itself.
                                   Watch.Stop()
                                   ' The newest form is last in OpenForms, so while the dialog is
                                   ' up, it is the dialog.
                                   Shown = Application.OpenForms(Application.OpenForms.Count - 1)
                                   Shown.Close()
                               End Sub
        Watch.Start()
        Try
            Open()
        Finally
            ' Disposing in Finally stops the timer even when Open throws. This also covers Open
            ' returning with no dialog: no messages were pumped, so no tick ran and Shown is still
            ' Nothing.
            Watch.Dispose()
        End Try
        ' A dialog shown modally is hidden rather than disposed on Close, so callers can still
        ' read its controls, as AboutShowsTheVersion reads TextVersion.
        Return Shown
    End Function

    ''' <summary>
    ''' Right-clicks the control and chooses What's This?, returning the hint panel's text.
    ''' </summary>
    Private Function WhatsThis(ByVal Target As Control) As String
        ' A right-button MouseUp on the control is the step that sets ButtonID to the control's
        ' Tag, before What's This? is chosen.
        Raise(Target, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0))
        Calc.mnuWhatsThis.PerformClick()
        ' OpenForms finds the panel by its form name. Its Load has already run, so HintText is
        ' filled.
        Dim Hint As frmHintPanel = Application.OpenForms("frmHintPanel")
        ' The panel closes when it loses the focus, which needs a window manager to move.
        Hint.Close()
        Return Hint.HintText.Text
    End Function

#Region " What a user does "

    <Fact>
    Public Sub StartReadsSettingsAndClosingSavesPosition()
        ' The fixture's form is closed first so its closing write of position happens now, not
        ' over the values planted below.
        Calc.Close()
        With HiveAction("HKCU", SettingsKey)
            .SetValue("Left", 40)
            .SetValue("Top", 30)
            .SetValue("CalcMemory", "7")
            .SetValue("XPThemes", 0)
            .SetValue("GroupItems", 1)
        End With
        ' A fresh form applies the planted values when shown: location 40,30, "M" because memory
        ' holds 7 and not 0, grouping on, and themes off.
        Dim Started As New frmCalculator
        Started.Show()
        Assert.Equal(New Drawing.Point(40, 30), Started.Location)
        Assert.Equal("M", Started.MemoryState.Text)
        Assert.False(Started.mnuXPThemes.Checked)
        Assert.True(Started.mnuGroupItems.Checked)
        Assert.True(Started.GroupedTextPanel.Visible)
        Assert.False(Started.NormalTextPanel.Visible)
        Started.ButtonMR.PerformClick()
        Assert.Equal("7", Started.TextPanel.Text)
        Started.Location = New Drawing.Point(55, 65)
        Started.Close()
        Assert.Equal(55, HiveAction("HKCU", SettingsKey).GetValue("Left"))
        Assert.Equal(65, HiveAction("HKCU", SettingsKey).GetValue("Top"))
    End Sub

    <Fact>
    Public Sub EntersNumbersFromButtonsAndKeys()
        Click(Calc.Button1, Calc.Button2)
        ' The keys give 1234.56. Back drops the 6 and F9 negates, giving -1234.5. Then Sgn
        ' restores the sign, Dec adds nothing since a point is already there, and 7 gives 1234.57.
        Press(Keys.D3, Keys.NumPad4, Keys.Decimal, Keys.D5, Keys.D6, Keys.Back, Keys.F9)
        Assert.Equal("-1234.5", Display)
        Click(Calc.ButtonSgn, Calc.ButtonDec, Calc.Button7)
        Assert.Equal("1234.57", Display)
    End Sub

    <Fact>
    Public Sub TwoOperandOperationsGiveTheirResult()
        Click(Calc.Button1, Calc.Button2, Calc.ButtonAdd, Calc.Button3, Calc.Button0, Calc.ButtonAns)
        Assert.Equal("42.", Display)
        Press(Keys.Escape, Keys.D2, Keys.Subtract, Keys.D5, Keys.Enter)
        Assert.Equal("-3.", Display)
        Press(Keys.Escape, Keys.D6)
        Type("*")
        Press(Keys.D7)
        Type("=")
        Assert.Equal("42.", Display)
        Press(Keys.Escape, Keys.D8, Keys.Divide, Keys.D4, Keys.Enter)
        Assert.Equal("2.", Display)
        Press(Keys.Escape, Keys.D2)
        Type("^")
        Press(Keys.D1, Keys.D0, Keys.Enter)
        Assert.Equal("1024.", Display)
        ' A left operand beyond Decimal range falls back to Double.
        Press(Keys.Escape)
        ' 1E+30 lies beyond Decimal's range of about 7.9E+28, so the sum is done in Double. There,
        ' adding 1 is lost to precision and the result stays 1E+30.
        Paste("1E+30")
        Click(Calc.ButtonAdd, Calc.Button1, Calc.ButtonAns)
        Assert.Equal("1E+30", Display)
    End Sub

    <Fact>
    Public Sub OneOperandFunctionsWorkOnTheDisplay()
        Press(Keys.D9)
        Type("@")
        Assert.Equal("3.", Display)
        Press(Keys.D4, Keys.R)
        Assert.Equal("0.25", Display)
        ' A digit typed after a function's result starts a new number: 100 L gives log10(100) = 2.
        Press(Keys.D1, Keys.D0, Keys.D0, Keys.L)
        Assert.Equal("2.", Display)
        Press(Keys.P)
        Assert.Equal("3.14159265358979", Display)
        ' A click on pi only shows pi, as the P key does: the pending operator stays "*".
        Click(Calc.Button2, Calc.ButtonMultiply, Calc.ButtonPI, Calc.ButtonAns)
        Assert.Equal("6.28318530717958", Display)
    End Sub

    <Fact>
    Public Sub AnErrorLocksTheCalculatorUntilCleared()
        Click(Calc.Button9, Calc.ButtonDivide, Calc.Button0, Calc.ButtonAns)
        ' "=" shows its result upper-cased.
        Assert.Equal("CANNOT DIVIDE BY ZERO.", Display)
        ' While the error shows, digits and operators are ignored until Escape clears it.
        Press(Keys.D5)
        Type("+")
        Assert.Equal("CANNOT DIVIDE BY ZERO.", Display)
        Press(Keys.Escape, Keys.D5)
        Assert.Equal("5.", Display)
    End Sub

    <Fact>
    Public Sub MemoryButtonsAndKeysKeepTheirValue()
        ' 6 is stored and C clears the display. Then 4 with MT adds to memory, giving 10, saved as
        ' the string "10".
        Click(Calc.Button6, Calc.ButtonMS, Calc.ButtonC, Calc.Button4, Calc.ButtonMT)
        Assert.Equal("M", Calc.MemoryState.Text)
        Assert.Equal("10", HiveAction("HKCU", SettingsKey).GetValue("CalcMemory"))
        Press(Keys.Escape, Keys.Control Or Keys.R)
        Assert.Equal("10.", Display)
        ' Ctrl+P adds the displayed 10 to memory's 10, so Ctrl+R recalls 20.
        Press(Keys.Control Or Keys.P, Keys.Control Or Keys.R)
        Assert.Equal("20.", Display)
        Press(Keys.D3, Keys.Control Or Keys.M)
        Click(Calc.ButtonMR)
        Assert.Equal("3.", Display)
        Press(Keys.Control Or Keys.L)
        Assert.Equal("", Calc.MemoryState.Text)
        Assert.Equal("0", HiveAction("HKCU", SettingsKey).GetValue("CalcMemory"))
        Click(Calc.ButtonMR)
        Assert.Equal("0.", Display)
    End Sub

    <Fact>
    Public Sub CopiesTheRawValueAndPastesWithASuffix()
        Click(Calc.Button1, Calc.Button2, Calc.Button3, Calc.Button4)
        ' Copy puts the raw entry on the clipboard, without the trailing point the display shows.
        Calc.mnuCopy.PerformClick()
        Assert.Equal("1234", Clipboard.GetText())
        ' The pasted text is trimmed, and a ":m" suffix in either case also stores the number in
        ' memory, which turns on the "M".
        Paste(" 12.5:m ")
        Assert.Equal("12.5", Calc.TextPanel.Text)
        Assert.Equal("M", Calc.MemoryState.Text)
        Paste("2.5:P")
        ' The ":C" suffix clears memory, so MR afterwards recalls 0 and the "M" goes away.
        Paste("1:C")
        Assert.Equal("", Calc.MemoryState.Text)
        Calc.ButtonMR.PerformClick()
        Assert.Equal("0", Calc.TextPanel.Text)
    End Sub

    <Fact>
    Public Sub ViewMenuGroupsDigitsAndTogglesThemes()
        Click(Calc.Button1, Calc.Button2, Calc.Button3, Calc.Button4, Calc.Button5, Calc.Button6, Calc.Button7)
        ' Setting Checked first fixes the starting state, whatever the stored setting, so the
        ' click turns grouping on and saves 1.
        Calc.mnuGroupItems.Checked = False
        Calc.mnuGroupItems.PerformClick()
        Assert.True(Calc.GroupedTextPanel.Visible)
        Assert.False(Calc.NormalTextPanel.Visible)
        Assert.Equal("1,234,567.", Calc.GroupedTextPanel.Text)
        Assert.Equal(1, HiveAction("HKCU", SettingsKey).GetValue("GroupItems"))
        ' Starting with themes on, the first click turns visual styles off and saves 0, and the
        ' second click saves 1 again.
        Calc.mnuXPThemes.Checked = True
        Calc.mnuXPThemes.PerformClick()
        Assert.Equal(VisualStyles.VisualStyleState.NoneEnabled, Application.VisualStyleState)
        Assert.Equal(0, HiveAction("HKCU", SettingsKey).GetValue("XPThemes"))
        Calc.mnuXPThemes.PerformClick()
        Assert.Equal(1, HiveAction("HKCU", SettingsKey).GetValue("XPThemes"))
    End Sub

    <Fact>
    Public Sub WhatsThisShowsTheHintForTheClickedControl()
        Dim Hint = WhatsThis(Calc.ButtonSR)
        Assert.StartsWith("Calculates the square root", Hint)
        Assert.EndsWith("Keyboard equivalent = @", Hint)
        ' The memory indicator's hint stops before the keyboard line is added.
        Hint = WhatsThis(Calc.MemoryState)
        Assert.Equal("Shows M when memory holds a number other than 0.", Hint)
    End Sub

    <Fact>
    Public Sub HelpContentsOpensTheHelpFileOrSaysItIsMissing()
        Assert.True(IO.File.Exists(CalcHelpFile))
        ' Mono cannot open a document (see README) and throws where Windows opens it; either
        ' way no message is shown.
        Dim Opened As Exception = Nothing
        Assert.Null(ModalWindow(Sub() Opened = Record.Exception(AddressOf Calc.mnuContents.PerformClick)))
        Assert.True(Opened Is Nothing OrElse TypeOf Opened Is ComponentModel.Win32Exception)
        ' With the help file moved away, Contents shows a message window instead. Finally moves
        ' the file back so later tests and runs find it.
        IO.File.Move(CalcHelpFile, CalcHelpFile & ".away")
        Try
            Assert.Equal("Welvitec Basic Calculator Help", ModalWindow(AddressOf Calc.mnuContents.PerformClick).Text)
        Finally
            IO.File.Move(CalcHelpFile & ".away", CalcHelpFile)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim About As frmAbout = ModalWindow(AddressOf Calc.mnuAbout.PerformClick)
        Assert.Equal("Version 1.0 Revision 5600", About.TextVersion.Text)
    End Sub

#End Region

#Region " The rules behind it "

    <Fact>
    Public Sub EntryKeepsTwentyEightDigitsAndDropsALeadingZero()
        Click(Calc.Button0, Calc.Button7)
        Assert.Equal("7", Calc.TextPanel.Text)
        Press(Keys.Back)
        Assert.Equal("0", Calc.TextPanel.Text)
        ' Thirty clicks of 9 leave 28 digits, because entry stops at that limit.
        For Digit = 1 To 30
            Click(Calc.Button9)
        Next
        Assert.Equal(StrDup(28, "9"), Calc.TextPanel.Text)
    End Sub

    <Fact>
    Public Sub OperatorsChainAndARepeatedEqualsRepeats()
        ' A second operator completes the first: 2 + 3 shows 5 when × is pressed, and 4 = then
        ' gives 20.
        Click(Calc.Button2, Calc.ButtonAdd, Calc.Button3, Calc.ButtonMultiply)
        Assert.Equal("5.", Display)
        Click(Calc.Button4, Calc.ButtonAns)
        Assert.Equal("20.", Display)
        ' The second = repeats "+ 3" on 5, giving 8.
        Click(Calc.ButtonC, Calc.Button2, Calc.ButtonAdd, Calc.Button3, Calc.ButtonAns, Calc.ButtonAns)
        Assert.Equal("8.", Display)
        ' A number begun after "=" starts a new calculation.
        Click(Calc.Button4, Calc.ButtonAdd, Calc.Button1, Calc.ButtonAns)
        Assert.Equal("5.", Display)
        ' A point at the start of a new number gives 0.5, and 0.5 + 1 = gives 1.5.
        Click(Calc.ButtonDec, Calc.Button5, Calc.ButtonAdd, Calc.Button1, Calc.ButtonAns)
        Assert.Equal("1.5", Display)
        ' A paste after = starts a new calculation, so 6 + 1 = gives 7.
        Paste("6")
        Click(Calc.ButtonAdd, Calc.Button1, Calc.ButtonAns)
        Assert.Equal("7.", Display)
    End Sub

    <Fact>
    Public Sub PercentIsTakenOfTheLeftOperand()
        ' With no left operand, 5 % is taken of 0 and shows 0. Then 200 + 10 % shows 20 (10% of
        ' 200), and = adds it to give 220.
        Click(Calc.Button5, Calc.ButtonPercent)
        Assert.Equal("0.", Display)
        Click(Calc.ButtonC, Calc.Button2, Calc.Button0, Calc.Button0, Calc.ButtonAdd, Calc.Button1, Calc.Button0, Calc.ButtonPercent)
        Assert.Equal("20.", Display)
        Click(Calc.ButtonAns)
        Assert.Equal("220.", Display)
    End Sub

    <Fact>
    Public Sub RootOfDegreeXNeedsAPositiveDegree()
        Press(Keys.D3, Keys.Y, Keys.D8, Keys.Enter)
        Assert.Equal("2.", Display)
        ' A degree of 0 fails at once, when the root key is pressed.
        Press(Keys.Escape, Keys.D0, Keys.Y)
        Assert.Equal("Invalid input for function.", Display)
    End Sub

    <Fact>
    Public Sub InvalidInputLocksUntilClearEntry()
        ' The steps give -4, whose square root is invalid. After CE, .5 is below 1, so its
        ' logarithm is invalid too.
        Click(Calc.ButtonMC, Calc.Button4, Calc.ButtonSgn, Calc.ButtonSR)
        Assert.Equal("Invalid input for function.", Display)
        Click(Calc.ButtonCE, Calc.ButtonDec, Calc.Button5, Calc.ButtonLog)
        Assert.Equal("Invalid input for function.", Display)
        ' While locked, MS stores nothing and the "M" stays off. Delete then clears the error.
        Click(Calc.Button1, Calc.ButtonMS)
        Assert.Equal("Invalid input for function.", Display)
        Assert.Equal("", Calc.MemoryState.Text)
        Press(Keys.Delete)
        Click(Calc.Button1)
        Assert.Equal("1.", Display)
    End Sub

    <Fact>
    Public Sub AResultTooLargeIsAnOverflow()
        ' 10 ^ 400 is beyond range, and the overflow locks entry as other errors do.
        Click(Calc.Button1, Calc.Button0, Calc.ButtonPW, Calc.Button4, Calc.Button0, Calc.Button0, Calc.ButtonAns)
        Assert.Equal("Overflow.", Display)
        Click(Calc.Button1)
        Assert.Equal("Overflow.", Display)
    End Sub

    <Fact>
    Public Sub PasteRefusesNegativesAndClearsOrRecallsBySuffix()
        Click(Calc.Button8, Calc.ButtonMS)
        ' A negative paste is refused: both the display and the stored memory keep 8.
        Paste("-3:m")
        Assert.Equal("8", Calc.TextPanel.Text)
        Assert.Equal("8", HiveAction("HKCU", SettingsKey).GetValue("CalcMemory"))
        ' Text that is not a number gives 0.
        Paste("abc")
        Assert.Equal("0", Calc.TextPanel.Text)
        Click(Calc.Button9, Calc.ButtonDivide, Calc.Button0, Calc.ButtonAns)
        ' The paste clears the divide-by-zero error, and the unknown ":q" suffix is ignored, so 6
        ' + 1 = gives 7.
        Paste("6:q")
        Click(Calc.ButtonAdd, Calc.Button1, Calc.ButtonAns)
        Assert.Equal("7.", Display)
        ' The ":R" suffix recalls memory's 8 instead of showing 5.
        Paste("5:R")
        Assert.Equal("8", Calc.TextPanel.Text)
    End Sub

#End Region

End Class
