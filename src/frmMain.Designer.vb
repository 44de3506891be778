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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbSource = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSrcServer = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSrcDatabase = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSrcImages = New System.Windows.Forms.TextBox()
        Me.btnSrcBrowse = New System.Windows.Forms.Button()
        Me.gbDest = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDestServer = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDestDatabase = New System.Windows.Forms.TextBox()
        Me.gbRun = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.btnLogBrowse = New System.Windows.Forms.Button()
        Me.gbAreas = New System.Windows.Forms.GroupBox()
        Me.chkCust = New System.Windows.Forms.CheckBox()
        Me.chkPartyLookup = New System.Windows.Forms.CheckBox()
        Me.chkUsers = New System.Windows.Forms.CheckBox()
        Me.chkSubdiv = New System.Windows.Forms.CheckBox()
        Me.chkInst = New System.Windows.Forms.CheckBox()
        Me.chkDocs = New System.Windows.Forms.CheckBox()
        Me.chkParties = New System.Windows.Forms.CheckBox()
        Me.chkLegals = New System.Windows.Forms.CheckBox()
        Me.chkAssessorNumbers = New System.Windows.Forms.CheckBox()
        Me.chkMarriage = New System.Windows.Forms.CheckBox()
        Me.chkRelated = New System.Windows.Forms.CheckBox()
        Me.chkImages = New System.Windows.Forms.CheckBox()
        Me.gbImages = New System.Windows.Forms.GroupBox()
        Me.radCopy = New System.Windows.Forms.RadioButton()
        Me.radCopySkip = New System.Windows.Forms.RadioButton()
        Me.radMove = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtStartID = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.linkSaveSettings = New System.Windows.Forms.LinkLabel()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.dlgFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.gbSource.SuspendLayout()
        Me.gbDest.SuspendLayout()
        Me.gbRun.SuspendLayout()
        Me.gbAreas.SuspendLayout()
        Me.gbImages.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbSource
        '
        Me.gbSource.Controls.Add(Me.Label1)
        Me.gbSource.Controls.Add(Me.txtSrcServer)
        Me.gbSource.Controls.Add(Me.Label2)
        Me.gbSource.Controls.Add(Me.txtSrcDatabase)
        Me.gbSource.Controls.Add(Me.Label3)
        Me.gbSource.Controls.Add(Me.txtSrcImages)
        Me.gbSource.Controls.Add(Me.btnSrcBrowse)
        Me.gbSource.Location = New System.Drawing.Point(12, 12)
        Me.gbSource.Name = "gbSource"
        Me.gbSource.Size = New System.Drawing.Size(576, 110)
        Me.gbSource.TabIndex = 0
        Me.gbSource.TabStop = False
        Me.gbSource.Text = "Source"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server:"
        '
        'txtSrcServer
        '
        Me.txtSrcServer.Location = New System.Drawing.Point(110, 19)
        Me.txtSrcServer.Name = "txtSrcServer"
        Me.txtSrcServer.Size = New System.Drawing.Size(456, 20)
        Me.txtSrcServer.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Database:"
        '
        'txtSrcDatabase
        '
        Me.txtSrcDatabase.Location = New System.Drawing.Point(110, 47)
        Me.txtSrcDatabase.Name = "txtSrcDatabase"
        Me.txtSrcDatabase.Size = New System.Drawing.Size(456, 20)
        Me.txtSrcDatabase.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Images folder:"
        '
        'txtSrcImages
        '
        Me.txtSrcImages.Location = New System.Drawing.Point(110, 75)
        Me.txtSrcImages.Name = "txtSrcImages"
        Me.txtSrcImages.Size = New System.Drawing.Size(370, 20)
        Me.txtSrcImages.TabIndex = 5
        '
        'btnSrcBrowse
        '
        Me.btnSrcBrowse.Location = New System.Drawing.Point(486, 73)
        Me.btnSrcBrowse.Name = "btnSrcBrowse"
        Me.btnSrcBrowse.Size = New System.Drawing.Size(80, 23)
        Me.btnSrcBrowse.TabIndex = 6
        Me.btnSrcBrowse.Text = "Browse..."
        Me.btnSrcBrowse.UseVisualStyleBackColor = True
        '
        'gbDest
        '
        Me.gbDest.Controls.Add(Me.Label4)
        Me.gbDest.Controls.Add(Me.txtDestServer)
        Me.gbDest.Controls.Add(Me.Label5)
        Me.gbDest.Controls.Add(Me.txtDestDatabase)
        Me.gbDest.Location = New System.Drawing.Point(12, 128)
        Me.gbDest.Name = "gbDest"
        Me.gbDest.Size = New System.Drawing.Size(576, 82)
        Me.gbDest.TabIndex = 1
        Me.gbDest.TabStop = False
        Me.gbDest.Text = "Destination"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Server:"
        '
        'txtDestServer
        '
        Me.txtDestServer.Location = New System.Drawing.Point(110, 19)
        Me.txtDestServer.Name = "txtDestServer"
        Me.txtDestServer.Size = New System.Drawing.Size(456, 20)
        Me.txtDestServer.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Database:"
        '
        'txtDestDatabase
        '
        Me.txtDestDatabase.Location = New System.Drawing.Point(110, 47)
        Me.txtDestDatabase.Name = "txtDestDatabase"
        Me.txtDestDatabase.Size = New System.Drawing.Size(456, 20)
        Me.txtDestDatabase.TabIndex = 3
        '
        'gbRun
        '
        Me.gbRun.Controls.Add(Me.Label6)
        Me.gbRun.Controls.Add(Me.txtLog)
        Me.gbRun.Controls.Add(Me.btnLogBrowse)
        Me.gbRun.Location = New System.Drawing.Point(12, 216)
        Me.gbRun.Name = "gbRun"
        Me.gbRun.Size = New System.Drawing.Size(576, 54)
        Me.gbRun.TabIndex = 2
        Me.gbRun.TabStop = False
        Me.gbRun.Text = "Log"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Log folder:"
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(110, 19)
        Me.txtLog.Name = "txtLog"
        Me.txtLog.Size = New System.Drawing.Size(370, 20)
        Me.txtLog.TabIndex = 1
        '
        'btnLogBrowse
        '
        Me.btnLogBrowse.Location = New System.Drawing.Point(486, 17)
        Me.btnLogBrowse.Name = "btnLogBrowse"
        Me.btnLogBrowse.Size = New System.Drawing.Size(80, 23)
        Me.btnLogBrowse.TabIndex = 2
        Me.btnLogBrowse.Text = "Browse..."
        Me.btnLogBrowse.UseVisualStyleBackColor = True
        '
        'gbAreas
        '
        Me.gbAreas.Controls.Add(Me.chkCust)
        Me.gbAreas.Controls.Add(Me.chkPartyLookup)
        Me.gbAreas.Controls.Add(Me.chkUsers)
        Me.gbAreas.Controls.Add(Me.chkSubdiv)
        Me.gbAreas.Controls.Add(Me.chkInst)
        Me.gbAreas.Controls.Add(Me.chkDocs)
        Me.gbAreas.Controls.Add(Me.chkParties)
        Me.gbAreas.Controls.Add(Me.chkLegals)
        Me.gbAreas.Controls.Add(Me.chkAssessorNumbers)
        Me.gbAreas.Controls.Add(Me.chkMarriage)
        Me.gbAreas.Controls.Add(Me.chkRelated)
        Me.gbAreas.Controls.Add(Me.chkImages)
        Me.gbAreas.Location = New System.Drawing.Point(12, 276)
        Me.gbAreas.Name = "gbAreas"
        Me.gbAreas.Size = New System.Drawing.Size(370, 130)
        Me.gbAreas.TabIndex = 3
        Me.gbAreas.TabStop = False
        Me.gbAreas.Text = "Convert"
        '
        'chkCust
        '
        Me.chkCust.AutoSize = True
        Me.chkCust.Location = New System.Drawing.Point(10, 20)
        Me.chkCust.Name = "chkCust"
        Me.chkCust.Size = New System.Drawing.Size(100, 17)
        Me.chkCust.TabIndex = 0
        Me.chkCust.Text = "Customers"
        Me.chkCust.UseVisualStyleBackColor = True
        '
        'chkPartyLookup
        '
        Me.chkPartyLookup.AutoSize = True
        Me.chkPartyLookup.Location = New System.Drawing.Point(10, 46)
        Me.chkPartyLookup.Name = "chkPartyLookup"
        Me.chkPartyLookup.Size = New System.Drawing.Size(100, 17)
        Me.chkPartyLookup.TabIndex = 1
        Me.chkPartyLookup.Text = "Party lookups"
        Me.chkPartyLookup.UseVisualStyleBackColor = True
        '
        'chkUsers
        '
        Me.chkUsers.AutoSize = True
        Me.chkUsers.Location = New System.Drawing.Point(10, 72)
        Me.chkUsers.Name = "chkUsers"
        Me.chkUsers.Size = New System.Drawing.Size(100, 17)
        Me.chkUsers.TabIndex = 2
        Me.chkUsers.Text = "Users"
        Me.chkUsers.UseVisualStyleBackColor = True
        '
        'chkSubdiv
        '
        Me.chkSubdiv.AutoSize = True
        Me.chkSubdiv.Location = New System.Drawing.Point(10, 98)
        Me.chkSubdiv.Name = "chkSubdiv"
        Me.chkSubdiv.Size = New System.Drawing.Size(100, 17)
        Me.chkSubdiv.TabIndex = 3
        Me.chkSubdiv.Text = "Subdivisions"
        Me.chkSubdiv.UseVisualStyleBackColor = True
        '
        'chkInst
        '
        Me.chkInst.AutoSize = True
        Me.chkInst.Location = New System.Drawing.Point(115, 20)
        Me.chkInst.Name = "chkInst"
        Me.chkInst.Size = New System.Drawing.Size(100, 17)
        Me.chkInst.TabIndex = 4
        Me.chkInst.Text = "Instruments"
        Me.chkInst.UseVisualStyleBackColor = True
        '
        'chkDocs
        '
        Me.chkDocs.AutoSize = True
        Me.chkDocs.Location = New System.Drawing.Point(115, 46)
        Me.chkDocs.Name = "chkDocs"
        Me.chkDocs.Size = New System.Drawing.Size(100, 17)
        Me.chkDocs.TabIndex = 5
        Me.chkDocs.Text = "Documents"
        Me.chkDocs.UseVisualStyleBackColor = True
        '
        'chkParties
        '
        Me.chkParties.AutoSize = True
        Me.chkParties.Location = New System.Drawing.Point(115, 72)
        Me.chkParties.Name = "chkParties"
        Me.chkParties.Size = New System.Drawing.Size(100, 17)
        Me.chkParties.TabIndex = 6
        Me.chkParties.Text = "Parties"
        Me.chkParties.UseVisualStyleBackColor = True
        '
        'chkLegals
        '
        Me.chkLegals.AutoSize = True
        Me.chkLegals.Location = New System.Drawing.Point(115, 98)
        Me.chkLegals.Name = "chkLegals"
        Me.chkLegals.Size = New System.Drawing.Size(100, 17)
        Me.chkLegals.TabIndex = 7
        Me.chkLegals.Text = "Legals"
        Me.chkLegals.UseVisualStyleBackColor = True
        '
        'chkAssessorNumbers
        '
        Me.chkAssessorNumbers.AutoSize = True
        Me.chkAssessorNumbers.Location = New System.Drawing.Point(220, 20)
        Me.chkAssessorNumbers.Name = "chkAssessorNumbers"
        Me.chkAssessorNumbers.Size = New System.Drawing.Size(100, 17)
        Me.chkAssessorNumbers.TabIndex = 8
        Me.chkAssessorNumbers.Text = "Assessor numbers"
        Me.chkAssessorNumbers.UseVisualStyleBackColor = True
        '
        'chkMarriage
        '
        Me.chkMarriage.AutoSize = True
        Me.chkMarriage.Location = New System.Drawing.Point(220, 46)
        Me.chkMarriage.Name = "chkMarriage"
        Me.chkMarriage.Size = New System.Drawing.Size(100, 17)
        Me.chkMarriage.TabIndex = 9
        Me.chkMarriage.Text = "Marriage applications"
        Me.chkMarriage.UseVisualStyleBackColor = True
        '
        'chkRelated
        '
        Me.chkRelated.AutoSize = True
        Me.chkRelated.Location = New System.Drawing.Point(220, 72)
        Me.chkRelated.Name = "chkRelated"
        Me.chkRelated.Size = New System.Drawing.Size(100, 17)
        Me.chkRelated.TabIndex = 10
        Me.chkRelated.Text = "Related documents"
        Me.chkRelated.UseVisualStyleBackColor = True
        '
        'chkImages
        '
        Me.chkImages.AutoSize = True
        Me.chkImages.Location = New System.Drawing.Point(220, 98)
        Me.chkImages.Name = "chkImages"
        Me.chkImages.Size = New System.Drawing.Size(100, 17)
        Me.chkImages.TabIndex = 11
        Me.chkImages.Text = "Images"
        Me.chkImages.UseVisualStyleBackColor = True
        '
        'gbImages
        '
        Me.gbImages.Controls.Add(Me.radCopy)
        Me.gbImages.Controls.Add(Me.radCopySkip)
        Me.gbImages.Controls.Add(Me.radMove)
        Me.gbImages.Location = New System.Drawing.Point(388, 276)
        Me.gbImages.Name = "gbImages"
        Me.gbImages.Size = New System.Drawing.Size(200, 130)
        Me.gbImages.TabIndex = 4
        Me.gbImages.TabStop = False
        Me.gbImages.Text = "Images"
        '
        'radCopy
        '
        Me.radCopy.Checked = True
        Me.radCopy.Location = New System.Drawing.Point(10, 20)
        Me.radCopy.Name = "radCopy"
        Me.radCopy.Size = New System.Drawing.Size(180, 17)
        Me.radCopy.TabIndex = 0
        Me.radCopy.Text = "Copy"
        Me.radCopy.UseVisualStyleBackColor = True
        '
        'radCopySkip
        '
        Me.radCopySkip.Location = New System.Drawing.Point(10, 46)
        Me.radCopySkip.Name = "radCopySkip"
        Me.radCopySkip.Size = New System.Drawing.Size(180, 17)
        Me.radCopySkip.TabIndex = 1
        Me.radCopySkip.Text = "Copy, skip existing files"
        Me.radCopySkip.UseVisualStyleBackColor = True
        '
        'radMove
        '
        Me.radMove.Location = New System.Drawing.Point(10, 72)
        Me.radMove.Name = "radMove"
        Me.radMove.Size = New System.Drawing.Size(180, 17)
        Me.radMove.TabIndex = 2
        Me.radMove.Text = "Move"
        Me.radMove.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtStartID)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtQty)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 412)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 54)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Documents"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Start ID:"
        '
        'txtStartID
        '
        Me.txtStartID.Location = New System.Drawing.Point(70, 19)
        Me.txtStartID.Name = "txtStartID"
        Me.txtStartID.Size = New System.Drawing.Size(100, 20)
        Me.txtStartID.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(190, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Quantity:"
        '
        'txtQty
        '
        Me.txtQty.Location = New System.Drawing.Point(250, 19)
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(100, 20)
        Me.txtQty.TabIndex = 3
        '
        'btnConvert
        '
        Me.btnConvert.Location = New System.Drawing.Point(388, 418)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(200, 48)
        Me.btnConvert.TabIndex = 6
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'linkSaveSettings
        '
        Me.linkSaveSettings.AutoSize = True
        Me.linkSaveSettings.Location = New System.Drawing.Point(12, 476)
        Me.linkSaveSettings.Name = "linkSaveSettings"
        Me.linkSaveSettings.Size = New System.Drawing.Size(80, 13)
        Me.linkSaveSettings.TabIndex = 7
        Me.linkSaveSettings.Text = "Save settings"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(388, 476)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(200, 13)
        Me.lblVersion.TabIndex = 8
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 496)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(576, 13)
        Me.lblStatus.TabIndex = 9
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 520)
        Me.Controls.Add(Me.gbSource)
        Me.Controls.Add(Me.gbDest)
        Me.Controls.Add(Me.gbRun)
        Me.Controls.Add(Me.gbAreas)
        Me.Controls.Add(Me.gbImages)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.linkSaveSettings)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TalleLor Conversion"
        Me.gbSource.ResumeLayout(False)
        Me.gbSource.PerformLayout()
        Me.gbDest.ResumeLayout(False)
        Me.gbDest.PerformLayout()
        Me.gbRun.ResumeLayout(False)
        Me.gbRun.PerformLayout()
        Me.gbAreas.ResumeLayout(False)
        Me.gbAreas.PerformLayout()
        Me.gbImages.ResumeLayout(False)
        Me.gbImages.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents gbSource As System.Windows.Forms.GroupBox
    Friend WithEvents gbDest As System.Windows.Forms.GroupBox
    Friend WithEvents gbAreas As System.Windows.Forms.GroupBox
    Friend WithEvents gbImages As System.Windows.Forms.GroupBox
    Friend WithEvents gbRun As System.Windows.Forms.GroupBox
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents linkSaveSettings As System.Windows.Forms.LinkLabel
    Friend WithEvents txtSrcImages As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcServer As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDestServer As System.Windows.Forms.TextBox
    Friend WithEvents txtDestDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSrcBrowse As System.Windows.Forms.Button
    Friend WithEvents btnLogBrowse As System.Windows.Forms.Button
    Friend WithEvents chkImages As System.Windows.Forms.CheckBox
    Friend WithEvents chkRelated As System.Windows.Forms.CheckBox
    Friend WithEvents chkLegals As System.Windows.Forms.CheckBox
    Friend WithEvents chkParties As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubdiv As System.Windows.Forms.CheckBox
    Friend WithEvents chkCust As System.Windows.Forms.CheckBox
    Friend WithEvents chkUsers As System.Windows.Forms.CheckBox
    Friend WithEvents chkDocs As System.Windows.Forms.CheckBox
    Friend WithEvents chkInst As System.Windows.Forms.CheckBox
    Friend WithEvents radMove As System.Windows.Forms.RadioButton
    Friend WithEvents radCopySkip As System.Windows.Forms.RadioButton
    Friend WithEvents radCopy As System.Windows.Forms.RadioButton
    Friend WithEvents txtStartID As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chkPartyLookup As System.Windows.Forms.CheckBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtQty As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkAssessorNumbers As System.Windows.Forms.CheckBox
    Friend WithEvents chkMarriage As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
