''' <summary>Main form that monitors the FTP server folders of the outlets and handhelds</summary>
Friend Class Main_Renamed
    Inherits System.Windows.Forms.Form
#Region "Variables"
    Private loginThread As Threading.Thread
    Private FileIn As String 'Location of the in files
    Private FileOut As String 'Location of the out files
    Private inpath As String 'Path of the in files
    Private outpath As String 'Path of the out files
    Private tidying As Boolean 'Status of the data tidy process
    Private canceltidy As Boolean 'Status wheteher data tidy is allowed to cancel
    Private hh_num As String  'Current connected handheld ID
    Public ftp_string As String
    Private link_failure As Boolean 'Indicate failure of connecting to handheld
    Private incorrect_username As Boolean
    Private ftpResponse As Integer
    Private debugging As Boolean 'Inidcates the program is in debug mode
    Private starting As Boolean 'Inidcates the program is in startup mode and some subroutines should not run until fully started
    Private previous_ftp_path As String
    Private previous_ftp_string As String
    Private treeRootNode As New TreeNode
    Private lastTreeRootNode As TreeNode

#End Region
#Region "Subs"

    ''' <summary>Monitor code cursor: hourglass or default</summary>
    Public Sub wait_cursor(ByVal _on As Boolean)
        Me.UseWaitCursor = _on
        ' Setting UseWaitCursor does not show until the pointer moves, so the pointer is nudged
        ' one pixel right on each call. DoEvents then repaints before the blocking FTP work
        ' starts.
        Windows.Forms.Cursor.Position = New Point(Windows.Forms.Cursor.Position.X + 1, Windows.Forms.Cursor.Position.Y)
        Windows.Forms.Application.DoEvents()
    End Sub

#End Region

    'UPGRADE_WARNING: Event Main_KeyDown may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Main_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '  'Causes the current data tidy process to be cancelled if [ESC] is pressed
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' Escape only requests a cancel while a tidy is running; at other times the key is
        ' ignored.
        If tidying And KeyCode = System.Windows.Forms.Keys.Escape Then
            canceltidy = True
        End If
    End Sub

    Private Sub Main_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L1
        debugging = False
        starting = True

        'Get saved option settings
        get_settings()
        ' The form is shown before the slow settings and FTP work so the window appears at once.
        Me.Visible = True

        'Force the form to be shown / drawn
        Me.Refresh()

        'Sets the monitor cursor to hourglass
        wait_cursor(True)

        'set data directory of handheld - contains all foods, stockcount, order and so on
        FTP_settings.get_default_settings()
L0:     'Sets the monitor cursor to default
        wait_cursor(False)
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume L0
        Resume Next

    End Sub
    Private Sub Main_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        'Save all the options settings to file
        save_settings()
    End Sub
    Private Sub FTPSetupButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FTPSetupButton.Click

        'Allows the user to set the FTP server details
        Me.Hide()
        FTPSetup.ShowDialog()
        Me.Show()

        ' The settings are reloaded after the dialog closes so the new server details apply to the
        ' login that follows.
        FTP_settings.get_default_settings()

        Login()

    End Sub
    Private Sub Image1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Image1.Click
        ' Clicking the image runs the same refresh as the hidden login button.
        LoginButton_Click(LoginButton, New System.EventArgs())
    End Sub
    Private Sub LoginButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LoginButton.Click
        On Error GoTo L1
        wait_cursor(True)
        Login()
L0:     'Sets the monitor cursor to default
        wait_cursor(False)
        Exit Sub

L1:
        ' Error 5 is reported as a connection failure and clears FTP_Connected. Any other error
        ' just shows its description.
        If Err.Number = 5 Then
            MsgBox("StockManager FTP Monitor: Cannot connect to server. Check your network connection and server address.")
            FTP_Connected = False
        Else
            MsgBox("StockManager FTP Monitor " & Err.Description)
        End If
        Resume L0
        Resume Next

    End Sub
    Private Sub OptionsButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptionsButton.Click
        Options.ShowDialog()
        Me.Show()
    End Sub
    Private Sub Picture1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.Click
        ' Clicking the picture toggles debug mode; there is no visible control for it.
        debugging = Not debugging
    End Sub
    ''' <summary>Checks that the Android Outlet folder exists, doesnt create the folder if missing</summary>
    Private Function Android_Outlet_Folder_Exists(ByRef folder_name As String) As Boolean
        ' Any listing that is not Nothing counts as existing, even an empty one.
        Android_Outlet_Folder_Exists = Not (ftp_dir(folder_name) Is Nothing)
    End Function

    Private Sub QuitButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuitButton.Click
        Me.Close()
    End Sub

    Private Sub Login()
        'Connect to the ftp account
        wait_cursor(True)
        System.Threading.Thread.Sleep(100)

        ' With no server address, logged_in is left unchanged and the tree is not refreshed.
        If FTP_Address <> "" Then
            Dim drive_info As String()
            drive_info = ftp_dir(FTP_StartFolder)

            If drive_info Is Nothing Then
                logged_in = False
            Else
                ' A listing with fewer than two entries is treated as a failed login.
                If drive_info.Length < 2 Then
                    logged_in = False
                Else
                    logged_in = True
                    Dim starttime As DateTime = Now

                    ' The previous snapshot is kept only when the current one has nodes, so a
                    ' failed or empty load never replaces the tree that the next refresh compares
                    ' against.
                    If treeRootNode.Nodes.Count <> 0 Then
                        lastTreeRootNode = treeRootNode
                    End If
                    treeRootNode = New TreeNode
                    ' The displayed tree is rebuilt from scratch on every refresh.
                    TreeView1.Nodes.Clear()
                    treeRootNode.Name = "mainNode"
                    treeRootNode.Text = FTP_Servername

                    loadTree(FTP_StartFolder, treeRootNode)
                    ' The first argument is the fresh listing and the second is the prior
                    ' snapshot. On the first refresh the prior snapshot is Nothing, and
                    ' populateTreeView replaces it ByRef with an empty node, so every liquor order
                    ' and handheld found then raises a notification.
                    populateTreeView(treeRootNode, lastTreeRootNode)
                    TreeView1.ExpandAll()
                    Dim endtime As DateTime = Now

                End If

            End If
        End If

        wait_cursor(False)

    End Sub
    Public Sub populateTreeView(ByRef topNode As TreeNode, ByRef oldTopNode As TreeNode)
        Dim newFoodNode As Windows.Forms.TreeNode
        Dim oldFoodNode As Windows.Forms.TreeNode

        Dim newLiquorNode As Windows.Forms.TreeNode
        Dim oldLiquorNode As Windows.Forms.TreeNode

        Dim foodPath As String
        Dim liquorPath As String

        Dim newrootNode As New Windows.Forms.TreeNode

        If oldTopNode Is Nothing Then
            oldTopNode = New Windows.Forms.TreeNode
        End If

        newrootNode.Name = topNode.Name
        newrootNode.Text = topNode.Text
        treeView1.Nodes.Add(newrootNode)

        'firstThough, find the food node
        For Each aSubNode As TreeNode In topNode.Nodes
            ' The match is exact and case-sensitive. If there is no "food" or "liquor" folder,
            ' that branch is skipped below because its source node stays Nothing.
            If aSubNode.Text = "food" Then
                newFoodNode = New TreeNode
                newFoodNode.Name = "food"
                newFoodNode.Text = "Food"
                newrootNode.Nodes.Add(newFoodNode)
                ' Despite the "old" prefix, oldFoodNode and oldLiquorNode come from topNode, the
                ' listing just loaded. Only oldTopNode holds the previous refresh.
                oldFoodNode = aSubNode
            End If
            If aSubNode.Text = "liquor" Then
                newLiquorNode = New TreeNode
                newLiquorNode.Name = "liquor"
                newLiquorNode.Text = "Liquor"
                newrootNode.Nodes.Add(newLiquorNode)
                oldLiquorNode = aSubNode
            End If
        Next

        Dim aStockMasterNode As TreeNode

        If Not oldFoodNode Is Nothing Then
            Dim allHHReturned As Boolean = False
            foodPath = FTP_StartFolder & "/food/to_handheld"
            'We initially search through the to_handheld folder, and cycle through each order

            If oldFoodNode.Nodes.Find(foodPath, False).Length = 1 Then
                Dim aFtoHhNode As TreeNode = oldFoodNode.Nodes.Find(foodPath, False)(0) 'Get the root /to_handheld node

                For Each aFtoHOutletNode As TreeNode In aFtoHhNode.Nodes
                    Dim aOutlet As New FTPOutletInfo
                    aOutlet.sentDate = (CType(aFtoHOutletNode.Tag, FTPMonitor.Utilities.FTP.FTPfileInfo).FileDateTime)
                    ' For example, "out28_Main_Bar" gives an id of "28" and a name of " Main Bar",
                    ' shown as " Main Bar (28)".
                    aOutlet.id = aFtoHOutletNode.Text.Split("_")(0).Replace("out", "")
                    aOutlet.name = aFtoHOutletNode.Text.Replace("out" & aOutlet.id, "").Replace("_", " ")

                    aStockMasterNode = New TreeNode
                    aStockMasterNode.Name = aFtoHOutletNode.Name
                    aStockMasterNode.Text = aOutlet.name & " (" & aOutlet.id & ")"
                    aStockMasterNode.ForeColor = Color.Red
                    newFoodNode.Nodes.Add(aStockMasterNode)

                    'Look for a /from_handheld folder for the given outlet ID (i.e. out28)
                    foodPath = FTP_StartFolder & "/food/from_handheld/out" & aOutlet.id
                    If oldFoodNode.Nodes.Find(foodPath, True).Length = 1 Then  'If we find /from_handheld folder
                        aStockMasterNode.ForeColor = Color.Orange 'At least one handheld has responded but not all
                        Dim aFhHNode As TreeNode = oldFoodNode.Nodes.Find(foodPath, True)(0)
                        allHHReturned = False

                        'Check if there are subfolders in the from_handheld folder
                        If aFhHNode.Nodes.Count = 0 Then 'If no subfolder then no handheld has returned the stock count yet
                            ' Red means no handheld has returned anything. An empty from_handheld
                            ' folder has no child nodes because loadTree adds nothing for an empty
                            ' listing.
                            aStockMasterNode.ForeColor = Color.Red
                        Else 'If there are subfolders then the corresponding handheld has returned the stock count
                            aStockMasterNode.ForeColor = Color.Orange 'Orange means some returned but not all
                            'Since some handhelds have returned we assume all handhelds hgave, if a handheld hasnt returned then this gets set to false later
                            'If aStockMasterNode = red then still assume they have returned
                            allHHReturned = True
                            For Each aHandheldNode As TreeNode In aFhHNode.Nodes
                                Dim aHandheld As New TreeNode
                                aHandheld.Text = aHandheldNode.Text 'It is easier to store the ID as the text
                                Dim newHhNodeInfo As New FTPHandheldInfo
                                newHhNodeInfo.id = aHandheldNode.Text
                                newHhNodeInfo.updateDate = CType(aHandheldNode.Tag, FTPMonitor.Utilities.FTP.FTPfileInfo).FileDateTime
                                aStockMasterNode.Nodes.Add(aHandheld)
                                aOutlet.hhInfo.Add(newHhNodeInfo)
                                If aHandheldNode.Nodes.Count > 0 Then  'If there are files within a handheld folder
                                    aHandheld.ForeColor = Color.Green 'This indicates all files have been returned
                                Else
                                    aHandheld.ForeColor = ForeColor.Orange 'This indicates the handheld has been created but files have not returned yet
                                    allHHReturned = False
                                End If
                            Next  'next handheld

                            If allHHReturned Then
                                aStockMasterNode.ForeColor = Color.Green
                            Else
                                aStockMasterNode.ForeColor = Color.Orange
                            End If
                        End If

                    End If
                Next
            End If
        End If

        If Not oldLiquorNode Is Nothing Then
            Dim allHHReturned As Boolean = False
            liquorPath = FTP_StartFolder & "/liquor/to_handheld"
            'We initially search through the to_handheld folder, and cycle through each order

            If oldLiquorNode.Nodes.Find(liquorPath, False).Length = 1 Then
                Dim aFtoHhNode As Windows.Forms.TreeNode = oldLiquorNode.Nodes.Find(liquorPath, False)(0) 'Get the root /to_handheld node
                For Each aFtoHOutletNode As TreeNode In aFtoHhNode.Nodes
                    aStockMasterNode = New TreeNode
                    Dim liquorSentDate As Date = (CType(aFtoHOutletNode.Tag, FTPMonitor.Utilities.FTP.FTPfileInfo).FileDateTime)
                    ' CInt drops leading zeros, so "out028_Bar" gives an id of "28". A prefix that
                    ' is not numeric raises an error here, which ends the refresh.
                    Dim outID As String = CStr(CInt(aFtoHOutletNode.Text.Split("_")(0).Replace("out", "")))
                    Dim outName As String = aFtoHOutletNode.Text.Replace("out" & outID, "").Replace("_", " ")
                    aStockMasterNode.Name = aFtoHOutletNode.Name
                    aStockMasterNode.Text = outName & " (" & outID & ")"
                    aStockMasterNode.ForeColor = Color.Red
                    Dim notified As Boolean = False
                    'even if the outlet folder is already there, a notification is displayed
                    If oldTopNode.Nodes.Find(aFtoHOutletNode.Name, True).Length > 0 Then
                        Dim oldOutletFolderDate As Date = (CType(oldTopNode.Nodes.Find(aFtoHOutletNode.Name, True)(0).Tag, FTPMonitor.Utilities.FTP.FTPfileInfo).FileDateTime)
                        If liquorSentDate = oldOutletFolderDate Then
                            notified = False
                        Else
                            notified = True
                        End If
                    Else
                        notified = True
                    End If

                    If notified Then
                        notify("Outlet " & aStockMasterNode.Text & " was sent from StockManager to the FTP server at " & liquorSentDate)
                    End If
                    notified = False

                    newLiquorNode.Nodes.Add(aStockMasterNode)
                    'Look for a /from_handheld folder for the given outlet ID (i.e. out28)
                    liquorPath = FTP_StartFolder & "/liquor/from_handheld/out" & outID
                    If oldLiquorNode.Nodes.Find(liquorPath, True).Length = 1 Then  'If we find /from_handheld folder
                        aStockMasterNode.ForeColor = Color.Orange 'At least one handheld has responded but not all
                        Dim aFhHNode As TreeNode = oldLiquorNode.Nodes.Find(liquorPath, True)(0)
                        allHHReturned = False

                        'Check if there are subfolders in the from_handheld folder
                        If aFhHNode.Nodes.Count = 0 Then 'If no subfolder then no handheld has returned the stock count yet
                            aStockMasterNode.ForeColor = Color.Red
                        Else 'If there are subfolders then the corresponding handheld has returned the stock count
                            aStockMasterNode.ForeColor = Color.Orange 'Orange means some returned but not all
                            'Since some handhelds have returned we assume all handhelds have, if a handheld hasnt returned then this gets set to false later
                            'If aStockMasterNode = red then still assume they have returned
                            allHHReturned = True
                            For Each aHandheldNode As TreeNode In aFhHNode.Nodes
                                Dim aHandheld As New TreeNode
                                aHandheld.Text = aHandheldNode.Text 'It is easier to store the ID as the text
                                Dim handheldDetail As String = aHandheldNode.Text
                                Dim handHeldReturnDate As Date = (CType(aHandheldNode.Tag, FTPMonitor.Utilities.FTP.FTPfileInfo).FileDateTime)
                                aStockMasterNode.Nodes.Add(aHandheld)
                                If aHandheldNode.Nodes.Count > 0 Then  'If there are files within a handheld folder
                                    aHandheld.ForeColor = Color.Green 'This indicates all files have been returned
                                Else
                                    aHandheld.ForeColor = ForeColor.Orange 'This indicates the handheld has been created but files have not returned yet
                                    allHHReturned = False
                                End If

                                ' A handheld is reported when its folder is new or its date has
                                ' changed. The message depends on whether the folder already holds
                                ' files.
                                Dim oldHandheld() As Windows.Forms.TreeNode = oldTopNode.Nodes.Find(aHandheldNode.Name, True)
                                If oldHandheld.Length = 0 Then
                                    If aHandheldNode.Nodes.Count > 0 Then
                                        notify("Handheld " & handheldDetail & " returned the count at " & handHeldReturnDate)
                                    Else
                                        notify("Handheld " & handheldDetail & " retrieved product files at " & handHeldReturnDate)
                                    End If
                                Else
                                    Dim oldhhReturnDate As Date = (CType(oldHandheld(0).Tag, FTPMonitor.Utilities.FTP.FTPfileInfo).FileDateTime)
                                    If oldhhReturnDate <> handHeldReturnDate Then
                                        If aHandheldNode.Nodes.Count > 0 Then
                                            notify("Handheld " & handheldDetail & " returned the count at " & handHeldReturnDate)
                                        Else
                                            notify("Handheld " & handheldDetail & " retrieved product files at " & handHeldReturnDate)
                                        End If
                                    End If
                                End If

                            Next  'next handheld
                            If allHHReturned Then
                                aStockMasterNode.ForeColor = Color.Green
                            Else
                                aStockMasterNode.ForeColor = Color.Orange
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    'Get the FOLDERS and FILES on the ftp site
    Public Sub loadTree(ByVal folder As String, ByRef parentnode As TreeNode)

        ' A new client is created for every folder visited, so one refresh lists the whole tree
        ' from the start folder down, with one listing per folder.
        Dim myFTP As New FTPMonitor.Utilities.FTP.FTPclient(FTP_Address & ":" & FTP_Port, FTP_Username, FTP_Password)
        Dim mydir As FTPMonitor.Utilities.FTP.FTPdirectory

        mydir = myFTP.ListDirectoryDetail(folder)

        If mydir.Count = 0 Then
            Exit Sub

        End If

        For Each ftpFile In mydir.GetFiles()

            Dim filestartprompt As New TreeNode
            ' The full path is the key later used by Nodes.Find, and the FTP entry in Tag supplies
            ' the dates compared between refreshes.
            filestartprompt.Name = ftpFile.FullName
            filestartprompt.Text = ftpFile.NameOnly
            filestartprompt.Tag = ftpFile
            parentnode.Nodes.Add(filestartprompt)

        Next

        For Each ftpdir In mydir.GetDirectories()

            ' Skipping "." and ".." stops the recursion from listing the same folder forever.
            If ftpdir.NameOnly = "." Or ftpdir.NameOnly = ".." Then
                Continue For
            End If

            Dim dirstartprompt As New TreeNode
            dirstartprompt.Name = ftpdir.FullName
            dirstartprompt.Text = ftpdir.NameOnly
            dirstartprompt.Tag = ftpdir
            parentnode.Nodes.Add(dirstartprompt)
            loadTree(ftpdir.FullName, dirstartprompt)
        Next

    End Sub
    Public Sub notify(ByVal msg As String)
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        ' The form is brought back from the tray but Timer1 is left running, so refreshes continue
        ' while the form is shown. MsgBox blocks until the user dismisses it.
        Me.NotifyIcon1.Visible = False
        MsgBox(msg, MsgBoxStyle.Information, "NOTIFICATION")

    End Sub
    Private Sub Main_Renamed_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' When the form is minized, it is hidden resulting in the form in the notification area.
        If (WindowState = FormWindowState.Minimized) Then
            Me.ShowInTaskbar = False
            Me.Hide()
            Me.NotifyIcon1.Visible = True
            ' Refreshing on Timer1 (every 20 seconds) happens only while the form sits in the
            ' tray.
            Me.Timer1.Enabled = True 'it will be used to notify the user when activities happen on the monitored folder
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        Me.NotifyIcon1.Visible = False
        ' Restoring the form stops the automatic refresh.
        Me.Timer1.Enabled = False
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped during the refresh because the modal notification boxes pump
        ' messages. Without this, a tick could start a second refresh inside the first.
        Me.Timer1.Enabled = False
        LoginButton_Click(Me, New System.EventArgs())

        Me.Timer1.Enabled = True
    End Sub

End Class
