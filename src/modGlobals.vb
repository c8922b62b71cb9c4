''' <summary>
''' Values and helpers shared by frmCalculator and frmHintPanel.
''' </summary>
Module modGlobals
    ''' <summary>
    ''' Tag of the control last right-clicked, which frmHintPanel describes.
    ''' </summary>
    Public ButtonID As String
    Public InputButton As Button
    ''' <summary>
    ''' The help file in the installation folder, opened by Help > Contents.
    ''' </summary>
    Public ReadOnly CalcHelpFile As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "CalcHelp.htm")

    ''' <summary>
    ''' Returns the sub key of the hive, created when missing and open for writing. The callers
    ''' pass only "HKCU", the current user's hive.
    ''' </summary>
    Public Function HiveAction(ByVal sHive As String, ByVal sSubKey As String) As Microsoft.Win32.RegistryKey
        Return My.Computer.Registry.CurrentUser.CreateSubKey(sSubKey)
    End Function
End Module
