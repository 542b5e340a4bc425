''' <summary>
''' Single-line text prompt. The constructor sets the title and default text, and when overwrite is
''' set the default is shown gray and cleared by the first other key. Enter sets DialogResult to OK
''' and copies the text into result; Escape sets Cancel and empties result.
''' </summary>
Public Class TextInput

    Public result As String
    ''' <summary>
    ''' Cleared after the first clearing so later keys edit normally.
    ''' </summary>
    Public firstKeypress As Boolean = True
    Public _overwrite As Boolean = True

    Public Sub New(ByVal title As String, ByVal defaultval As String, ByVal overwrite As Boolean)
        InitializeComponent()
        Me.Text = title
        InputText.Text = defaultval
        _overwrite = overwrite
        If _overwrite And Not defaultval = "" Then
            InputText.ForeColor = Color.Gray
        End If
    End Sub

    Private Sub Items_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InputText.KeyDown
        'Text box input
        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            result = InputText.Text
        ElseIf e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            result = ""
        ElseIf firstKeypress And _overwrite Then
            InputText.ForeColor = Color.Black
            InputText.Text = ""
            firstKeypress = False
        End If

    End Sub

    Private Sub TextInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fixed screen position in pixels.
        Me.Top = 110
        Me.Left = 10

    End Sub
End Class
