''' <summary>
''' Lets the user choose which of several tv.com search results is the show in a folder. Rows
''' stay in the order they were added, so SelectedItem indexes the search matches.
''' </summary>
Public Class SelectShow

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The name of the show folder, shown so the user knows which folder the choice is for.
    ''' </summary>
    Public WriteOnly Property FolderName() As String
        Set(ByVal Value As String)
            lblFolder.Text = "Select the show for the folder '" & Value & "':"
        End Set
    End Property

    ''' <summary>
    ''' The index of the chosen row. The first row is chosen when the dialog opens.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As Integer
        Get
            Return lstShows.SelectedIndex
        End Get
    End Property

    Public Sub AddShow(ByVal value As String)
        lstShows.Items.Add(value)
        If lstShows.SelectedIndex < 0 Then lstShows.SelectedIndex = 0
    End Sub

End Class
