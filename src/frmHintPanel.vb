''' <summary>
''' The "What's This?" panel. It describes the control whose Tag frmCalculator recorded in
''' ButtonID, and names its keyboard equivalent, which is the Tag itself.
''' </summary>
Public Class frmHintPanel

    Private Sub frmHintPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Opens beside the pointer.
        Me.Location = Cursor.Position + New Size(8, 8)
        Select Case ButtonID
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                HintText.Text = "Puts this number in the calculator display. A number can have up to 28 digits."
            Case "."
                HintText.Text = "Inserts a decimal point in the displayed number. At the start of a new number it gives 0."
            Case "F9"
                HintText.Text = "Changes the sign of the displayed number."
            Case "BACKSPACE"
                HintText.Text = "Deletes the last digit of the displayed number."
            Case "ESC"
                HintText.Text = "Clears the current calculation and any error."
            Case "DELETE"
                HintText.Text = "Clears the displayed number and any error. The pending operation stays."
            Case "+"
                HintText.Text = "Adds the next number to the displayed number."
            Case "-"
                HintText.Text = "Subtracts the next number from the displayed number."
            Case "*"
                HintText.Text = "Multiplies the displayed number by the next number."
            Case "/"
                HintText.Text = "Divides the displayed number by the next number."
            Case "^"
                HintText.Text = "Raises the displayed number (x) to the power of the next number (y)."
            Case "Y"
                HintText.Text = "Takes the x-th root of the next number (y), where x is the displayed number. For example, 3 x√y 8 = shows 2."
            Case "ENTER"
                HintText.Text = "Performs the pending operation. Pressed again, it repeats the last operation."
            Case "@"
                HintText.Text = "Calculates the square root of the displayed number."
            Case "%"
                HintText.Text = "Takes the displayed number as a percentage of the first number. For example, 200 + 10 % shows 20."
            Case "r"
                HintText.Text = "Calculates the reciprocal (1/x) of the displayed number."
            Case "p"
                HintText.Text = "Displays the value of pi."
            Case "L"
                HintText.Text = "Calculates the base 10 logarithm of the displayed number, which must be 1 or more."
            Case "CTRL+L"
                HintText.Text = "Clears the number stored in memory."
            Case "CTRL+R"
                HintText.Text = "Recalls the number stored in memory to the display. Memory keeps the number."
            Case "CTRL+M"
                HintText.Text = "Stores the displayed number in memory, replacing what was there."
            Case "CTRL+P"
                HintText.Text = "Adds the displayed number to the number stored in memory."
            Case "MD"
                ' The memory indicator has no keyboard equivalent.
                HintText.Text = "Shows M when memory holds a number other than 0."
                Exit Sub
        End Select
        HintText.Text &= vbCrLf & vbCrLf & "Keyboard equivalent = " & ButtonID
    End Sub

    ''' <summary>
    ''' Takes the focus, as the panel closes when it loses it.
    ''' </summary>
    Private Sub frmHintPanel_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Closing on losing focus disposes the default instance, so the next What's This? opens a
    ''' new panel for the new ButtonID.
    ''' </summary>
    Private Sub frmHintPanel_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Me.Close()
    End Sub
End Class
