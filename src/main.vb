Module main

    ''' <summary>
    ''' Windows Forms needs STA for clipboard, drag-drop and common dialogs.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        ' The STAThread attribute has already set the apartment state to STA
        ' Initialize the main form
        Application.Run(New mainForm())
    End Sub

End Module
