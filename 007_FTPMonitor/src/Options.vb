''' <summary>
''' Edits the home folder path: loading copies HomeDir into StocksPath and hides Main_Renamed, and
''' any close, including CloseButton, writes the box's text back to HomeDir.
''' </summary>
Friend Class Options
	Inherits System.Windows.Forms.Form

	Private Sub Options_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Load the screen options here.
		StocksPath.Text = HomeDir
		Main_Renamed.Hide()
	End Sub

	Private Sub Options_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		HomeDir = StocksPath.Text
	End Sub

	Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click
		Me.Close()
	End Sub
End Class
