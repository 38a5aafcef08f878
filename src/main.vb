Module main

    ''' <summary>
    ''' Windows Forms needs STA for clipboard, drag-drop and common dialogs.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        ' Set the apartment state to STA
        System.Threading.Thread.CurrentThread.ApartmentState = Threading.ApartmentState.STA
        ' Initialize the main form
        Dim mf As New mainForm()
        Application.Run(mf)
    End Sub

End Module
