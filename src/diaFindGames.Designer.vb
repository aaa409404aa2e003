<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class diaFindGames
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.gbxSeasonIDs = New System.Windows.Forms.GroupBox()
        Me.lblSelectedSeasonID = New System.Windows.Forms.Label()
        Me.btnGetSeasons = New System.Windows.Forms.Button()
        Me.lstSeasonIDs = New System.Windows.Forms.ListBox()
        Me.gbxSchedules = New System.Windows.Forms.GroupBox()
        Me.lblSelectedGameID = New System.Windows.Forms.Label()
        Me.btnGetGames = New System.Windows.Forms.Button()
        Me.lstGameIDs = New System.Windows.Forms.ListBox()
        Me.gbxHomeTeamID = New System.Windows.Forms.GroupBox()
        Me.lblSelectedTeamID = New System.Windows.Forms.Label()
        Me.btnGetHomeTeamIDs = New System.Windows.Forms.Button()
        Me.lstTeamIDs = New System.Windows.Forms.ListBox()
        Me.bgxSoftball = New System.Windows.Forms.GroupBox()
        Me.rbtnBaseball = New System.Windows.Forms.RadioButton()
        Me.rbtnSoftball = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbxSeasonIDs.SuspendLayout()
        Me.gbxSchedules.SuspendLayout()
        Me.gbxHomeTeamID.SuspendLayout()
        Me.bgxSoftball.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(479, 433)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 32)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 4)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 4)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'gbxSeasonIDs
        '
        Me.gbxSeasonIDs.Controls.Add(Me.lblSelectedSeasonID)
        Me.gbxSeasonIDs.Controls.Add(Me.btnGetSeasons)
        Me.gbxSeasonIDs.Controls.Add(Me.lstSeasonIDs)
        Me.gbxSeasonIDs.Location = New System.Drawing.Point(12, 68)
        Me.gbxSeasonIDs.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbxSeasonIDs.Name = "gbxSeasonIDs"
        Me.gbxSeasonIDs.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbxSeasonIDs.Size = New System.Drawing.Size(610, 108)
        Me.gbxSeasonIDs.TabIndex = 1
        Me.gbxSeasonIDs.TabStop = False
        Me.gbxSeasonIDs.Text = "Get Season IDs"
        '
        'lblSelectedSeasonID
        '
        Me.lblSelectedSeasonID.AutoSize = True
        Me.lblSelectedSeasonID.Location = New System.Drawing.Point(5, 81)
        Me.lblSelectedSeasonID.Name = "lblSelectedSeasonID"
        Me.lblSelectedSeasonID.Size = New System.Drawing.Size(101, 14)
        Me.lblSelectedSeasonID.TabIndex = 9
        Me.lblSelectedSeasonID.Text = "Selected Season ID"
        '
        'btnGetSeasons
        '
        Me.btnGetSeasons.Location = New System.Drawing.Point(540, 19)
        Me.btnGetSeasons.Name = "btnGetSeasons"
        Me.btnGetSeasons.Size = New System.Drawing.Size(64, 60)
        Me.btnGetSeasons.TabIndex = 1
        Me.btnGetSeasons.Text = "Search.."
        Me.btnGetSeasons.UseVisualStyleBackColor = True
        '
        'lstSeasonIDs
        '
        Me.lstSeasonIDs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSeasonIDs.FormattingEnabled = True
        Me.lstSeasonIDs.ItemHeight = 14
        Me.lstSeasonIDs.Location = New System.Drawing.Point(5, 19)
        Me.lstSeasonIDs.Name = "lstSeasonIDs"
        Me.lstSeasonIDs.Size = New System.Drawing.Size(529, 60)
        Me.lstSeasonIDs.TabIndex = 0
        '
        'gbxSchedules
        '
        Me.gbxSchedules.Controls.Add(Me.lblSelectedGameID)
        Me.gbxSchedules.Controls.Add(Me.btnGetGames)
        Me.gbxSchedules.Controls.Add(Me.lstGameIDs)
        Me.gbxSchedules.Location = New System.Drawing.Point(12, 313)
        Me.gbxSchedules.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbxSchedules.Name = "gbxSchedules"
        Me.gbxSchedules.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbxSchedules.Size = New System.Drawing.Size(610, 108)
        Me.gbxSchedules.TabIndex = 2
        Me.gbxSchedules.TabStop = False
        Me.gbxSchedules.Text = "Get Game IDs"
        '
        'lblSelectedGameID
        '
        Me.lblSelectedGameID.AutoSize = True
        Me.lblSelectedGameID.Location = New System.Drawing.Point(5, 81)
        Me.lblSelectedGameID.Name = "lblSelectedGameID"
        Me.lblSelectedGameID.Size = New System.Drawing.Size(92, 14)
        Me.lblSelectedGameID.TabIndex = 10
        Me.lblSelectedGameID.Text = "Selected Game ID"
        '
        'btnGetGames
        '
        Me.btnGetGames.Location = New System.Drawing.Point(540, 19)
        Me.btnGetGames.Name = "btnGetGames"
        Me.btnGetGames.Size = New System.Drawing.Size(64, 60)
        Me.btnGetGames.TabIndex = 1
        Me.btnGetGames.Text = "Search.."
        Me.btnGetGames.UseVisualStyleBackColor = True
        '
        'lstGameIDs
        '
        Me.lstGameIDs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstGameIDs.FormattingEnabled = True
        Me.lstGameIDs.ItemHeight = 14
        Me.lstGameIDs.Location = New System.Drawing.Point(5, 19)
        Me.lstGameIDs.Name = "lstGameIDs"
        Me.lstGameIDs.Size = New System.Drawing.Size(529, 60)
        Me.lstGameIDs.TabIndex = 0
        '
        'gbxHomeTeamID
        '
        Me.gbxHomeTeamID.Controls.Add(Me.lblSelectedTeamID)
        Me.gbxHomeTeamID.Controls.Add(Me.btnGetHomeTeamIDs)
        Me.gbxHomeTeamID.Controls.Add(Me.lstTeamIDs)
        Me.gbxHomeTeamID.Location = New System.Drawing.Point(12, 184)
        Me.gbxHomeTeamID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbxHomeTeamID.Name = "gbxHomeTeamID"
        Me.gbxHomeTeamID.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gbxHomeTeamID.Size = New System.Drawing.Size(610, 108)
        Me.gbxHomeTeamID.TabIndex = 11
        Me.gbxHomeTeamID.TabStop = False
        Me.gbxHomeTeamID.Text = "Get Home Team ID"
        '
        'lblSelectedTeamID
        '
        Me.lblSelectedTeamID.AutoSize = True
        Me.lblSelectedTeamID.Location = New System.Drawing.Point(5, 81)
        Me.lblSelectedTeamID.Name = "lblSelectedTeamID"
        Me.lblSelectedTeamID.Size = New System.Drawing.Size(89, 14)
        Me.lblSelectedTeamID.TabIndex = 10
        Me.lblSelectedTeamID.Text = "Selected Team ID"
        '
        'btnGetHomeTeamIDs
        '
        Me.btnGetHomeTeamIDs.Location = New System.Drawing.Point(540, 19)
        Me.btnGetHomeTeamIDs.Name = "btnGetHomeTeamIDs"
        Me.btnGetHomeTeamIDs.Size = New System.Drawing.Size(64, 60)
        Me.btnGetHomeTeamIDs.TabIndex = 1
        Me.btnGetHomeTeamIDs.Text = "Search.."
        Me.btnGetHomeTeamIDs.UseVisualStyleBackColor = True
        '
        'lstTeamIDs
        '
        Me.lstTeamIDs.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTeamIDs.FormattingEnabled = True
        Me.lstTeamIDs.ItemHeight = 14
        Me.lstTeamIDs.Location = New System.Drawing.Point(5, 19)
        Me.lstTeamIDs.Name = "lstTeamIDs"
        Me.lstTeamIDs.Size = New System.Drawing.Size(529, 60)
        Me.lstTeamIDs.TabIndex = 0
        '
        'bgxSoftball
        '
        Me.bgxSoftball.Controls.Add(Me.rbtnSoftball)
        Me.bgxSoftball.Controls.Add(Me.rbtnBaseball)
        Me.bgxSoftball.Location = New System.Drawing.Point(12, 12)
        Me.bgxSoftball.Name = "bgxSoftball"
        Me.bgxSoftball.Size = New System.Drawing.Size(610, 49)
        Me.bgxSoftball.TabIndex = 12
        Me.bgxSoftball.TabStop = False
        Me.bgxSoftball.Text = "Sport Type"
        '
        'rbtnBaseball
        '
        Me.rbtnBaseball.AutoSize = True
        Me.rbtnBaseball.Checked = True
        Me.rbtnBaseball.Location = New System.Drawing.Point(6, 19)
        Me.rbtnBaseball.Name = "rbtnBaseball"
        Me.rbtnBaseball.Size = New System.Drawing.Size(66, 18)
        Me.rbtnBaseball.TabIndex = 0
        Me.rbtnBaseball.TabStop = True
        Me.rbtnBaseball.Text = "Baseball"
        Me.rbtnBaseball.UseVisualStyleBackColor = True
        '
        'rbtnSoftball
        '
        Me.rbtnSoftball.AutoSize = True
        Me.rbtnSoftball.Location = New System.Drawing.Point(95, 19)
        Me.rbtnSoftball.Name = "rbtnSoftball"
        Me.rbtnSoftball.Size = New System.Drawing.Size(61, 18)
        Me.rbtnSoftball.TabIndex = 1
        Me.rbtnSoftball.Text = "Softball"
        Me.rbtnSoftball.UseVisualStyleBackColor = True
        '
        'diaFindGames
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(636, 478)
        Me.Controls.Add(Me.bgxSoftball)
        Me.Controls.Add(Me.gbxHomeTeamID)
        Me.Controls.Add(Me.gbxSchedules)
        Me.Controls.Add(Me.gbxSeasonIDs)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "diaFindGames"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FindGames"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbxSeasonIDs.ResumeLayout(False)
        Me.gbxSeasonIDs.PerformLayout()
        Me.gbxSchedules.ResumeLayout(False)
        Me.gbxSchedules.PerformLayout()
        Me.gbxHomeTeamID.ResumeLayout(False)
        Me.gbxHomeTeamID.PerformLayout()
        Me.bgxSoftball.ResumeLayout(False)
        Me.bgxSoftball.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents gbxSeasonIDs As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetSeasons As System.Windows.Forms.Button
    Friend WithEvents lstSeasonIDs As System.Windows.Forms.ListBox
    Friend WithEvents gbxSchedules As System.Windows.Forms.GroupBox
    Friend WithEvents btnGetGames As System.Windows.Forms.Button
    Friend WithEvents lstGameIDs As System.Windows.Forms.ListBox
    Friend WithEvents lblSelectedSeasonID As System.Windows.Forms.Label
    Friend WithEvents lblSelectedGameID As System.Windows.Forms.Label
    Friend WithEvents gbxHomeTeamID As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectedTeamID As System.Windows.Forms.Label
    Friend WithEvents btnGetHomeTeamIDs As System.Windows.Forms.Button
    Friend WithEvents lstTeamIDs As System.Windows.Forms.ListBox
    Friend WithEvents bgxSoftball As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnSoftball As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnBaseball As System.Windows.Forms.RadioButton
End Class
