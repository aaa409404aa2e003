<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Me.lstLog = New System.Windows.Forms.ListBox()
        Me.btnClearLog = New System.Windows.Forms.Button()
        Me.btnStartStop = New System.Windows.Forms.Button()
        Me.lblAwayID = New System.Windows.Forms.Label()
        Me.txtAwayID = New System.Windows.Forms.TextBox()
        Me.txtSeaonID = New System.Windows.Forms.TextBox()
        Me.lblHomeID = New System.Windows.Forms.Label()
        Me.lblSesaonID = New System.Windows.Forms.Label()
        Me.txtHomeID = New System.Windows.Forms.TextBox()
        Me.lblGameID = New System.Windows.Forms.Label()
        Me.btnFindGameID = New System.Windows.Forms.Button()
        Me.txtGameID = New System.Windows.Forms.TextBox()
        Me.tmrFetch = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAutoStart = New System.Windows.Forms.Timer(Me.components)
        Me.btnOpenOutput = New System.Windows.Forms.Button()
        Me.lblHomeABV = New System.Windows.Forms.Label()
        Me.txtHomeABV = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lstLog
        '
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.ItemHeight = 16
        Me.lstLog.Location = New System.Drawing.Point(306, 13)
        Me.lstLog.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(548, 148)
        Me.lstLog.TabIndex = 9
        '
        'btnClearLog
        '
        Me.btnClearLog.Location = New System.Drawing.Point(860, 70)
        Me.btnClearLog.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(131, 38)
        Me.btnClearLog.TabIndex = 11
        Me.btnClearLog.Text = "Clear Log"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'btnStartStop
        '
        Me.btnStartStop.Location = New System.Drawing.Point(860, 13)
        Me.btnStartStop.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnStartStop.Name = "btnStartStop"
        Me.btnStartStop.Size = New System.Drawing.Size(131, 38)
        Me.btnStartStop.TabIndex = 10
        Me.btnStartStop.Text = "Start / Stop"
        Me.btnStartStop.UseVisualStyleBackColor = True
        '
        'lblAwayID
        '
        Me.lblAwayID.AutoSize = True
        Me.lblAwayID.Location = New System.Drawing.Point(228, 150)
        Me.lblAwayID.Name = "lblAwayID"
        Me.lblAwayID.Size = New System.Drawing.Size(56, 16)
        Me.lblAwayID.TabIndex = 36
        Me.lblAwayID.Text = "Away ID"
        '
        'txtAwayID
        '
        Me.txtAwayID.Location = New System.Drawing.Point(105, 145)
        Me.txtAwayID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtAwayID.Name = "txtAwayID"
        Me.txtAwayID.Size = New System.Drawing.Size(115, 22)
        Me.txtAwayID.TabIndex = 35
        '
        'txtSeaonID
        '
        Me.txtSeaonID.Location = New System.Drawing.Point(105, 13)
        Me.txtSeaonID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtSeaonID.Name = "txtSeaonID"
        Me.txtSeaonID.Size = New System.Drawing.Size(115, 22)
        Me.txtSeaonID.TabIndex = 34
        '
        'lblHomeID
        '
        Me.lblHomeID.AutoSize = True
        Me.lblHomeID.Location = New System.Drawing.Point(228, 87)
        Me.lblHomeID.Name = "lblHomeID"
        Me.lblHomeID.Size = New System.Drawing.Size(58, 16)
        Me.lblHomeID.TabIndex = 33
        Me.lblHomeID.Text = "Home ID"
        '
        'lblSesaonID
        '
        Me.lblSesaonID.AutoSize = True
        Me.lblSesaonID.Location = New System.Drawing.Point(228, 17)
        Me.lblSesaonID.Name = "lblSesaonID"
        Me.lblSesaonID.Size = New System.Drawing.Size(68, 16)
        Me.lblSesaonID.TabIndex = 32
        Me.lblSesaonID.Text = "Season ID"
        '
        'txtHomeID
        '
        Me.txtHomeID.Location = New System.Drawing.Point(105, 82)
        Me.txtHomeID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtHomeID.Name = "txtHomeID"
        Me.txtHomeID.Size = New System.Drawing.Size(115, 22)
        Me.txtHomeID.TabIndex = 31
        '
        'lblGameID
        '
        Me.lblGameID.AutoSize = True
        Me.lblGameID.Location = New System.Drawing.Point(228, 52)
        Me.lblGameID.Name = "lblGameID"
        Me.lblGameID.Size = New System.Drawing.Size(59, 16)
        Me.lblGameID.TabIndex = 29
        Me.lblGameID.Text = "Game ID"
        '
        'btnFindGameID
        '
        Me.btnFindGameID.Location = New System.Drawing.Point(12, 13)
        Me.btnFindGameID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnFindGameID.Name = "btnFindGameID"
        Me.btnFindGameID.Size = New System.Drawing.Size(87, 153)
        Me.btnFindGameID.TabIndex = 27
        Me.btnFindGameID.Text = "New Game"
        Me.btnFindGameID.UseVisualStyleBackColor = True
        '
        'txtGameID
        '
        Me.txtGameID.Location = New System.Drawing.Point(105, 48)
        Me.txtGameID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtGameID.Name = "txtGameID"
        Me.txtGameID.Size = New System.Drawing.Size(115, 22)
        Me.txtGameID.TabIndex = 26
        '
        'tmrFetch
        '
        Me.tmrFetch.Interval = 333
        '
        'tmrAutoStart
        '
        Me.tmrAutoStart.Interval = 1000
        '
        'btnOpenOutput
        '
        Me.btnOpenOutput.Location = New System.Drawing.Point(860, 120)
        Me.btnOpenOutput.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btnOpenOutput.Name = "btnOpenOutput"
        Me.btnOpenOutput.Size = New System.Drawing.Size(131, 38)
        Me.btnOpenOutput.TabIndex = 37
        Me.btnOpenOutput.Text = "Open Output Folder"
        Me.btnOpenOutput.UseVisualStyleBackColor = True
        '
        'lblHomeABV
        '
        Me.lblHomeABV.AutoSize = True
        Me.lblHomeABV.Location = New System.Drawing.Point(228, 120)
        Me.lblHomeABV.Name = "lblHomeABV"
        Me.lblHomeABV.Size = New System.Drawing.Size(72, 16)
        Me.lblHomeABV.TabIndex = 39
        Me.lblHomeABV.Text = "Home ABV"
        '
        'txtHomeABV
        '
        Me.txtHomeABV.Location = New System.Drawing.Point(105, 115)
        Me.txtHomeABV.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txtHomeABV.Name = "txtHomeABV"
        Me.txtHomeABV.Size = New System.Drawing.Size(115, 22)
        Me.txtHomeABV.TabIndex = 38
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1003, 181)
        Me.Controls.Add(Me.lblHomeABV)
        Me.Controls.Add(Me.txtHomeABV)
        Me.Controls.Add(Me.btnOpenOutput)
        Me.Controls.Add(Me.lblAwayID)
        Me.Controls.Add(Me.txtAwayID)
        Me.Controls.Add(Me.txtSeaonID)
        Me.Controls.Add(Me.lblHomeID)
        Me.Controls.Add(Me.lblSesaonID)
        Me.Controls.Add(Me.txtHomeID)
        Me.Controls.Add(Me.lblGameID)
        Me.Controls.Add(Me.btnFindGameID)
        Me.Controls.Add(Me.txtGameID)
        Me.Controls.Add(Me.btnClearLog)
        Me.Controls.Add(Me.btnStartStop)
        Me.Controls.Add(Me.lstLog)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmMain"
        Me.Text = "Scorebook API Fetch"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents btnStartStop As System.Windows.Forms.Button
    Friend WithEvents lblAwayID As System.Windows.Forms.Label
    Friend WithEvents txtAwayID As System.Windows.Forms.TextBox
    Friend WithEvents txtSeaonID As System.Windows.Forms.TextBox
    Friend WithEvents lblHomeID As System.Windows.Forms.Label
    Friend WithEvents lblSesaonID As System.Windows.Forms.Label
    Friend WithEvents txtHomeID As System.Windows.Forms.TextBox
    Friend WithEvents lblGameID As System.Windows.Forms.Label
    Friend WithEvents btnFindGameID As System.Windows.Forms.Button
    Friend WithEvents txtGameID As System.Windows.Forms.TextBox
    Friend WithEvents tmrFetch As System.Windows.Forms.Timer
    Friend WithEvents tmrAutoStart As System.Windows.Forms.Timer
    Friend WithEvents btnOpenOutput As System.Windows.Forms.Button
    Friend WithEvents lblHomeABV As System.Windows.Forms.Label
    Friend WithEvents txtHomeABV As System.Windows.Forms.TextBox

End Class
