<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Main))
        Me.ofd_Main = New System.Windows.Forms.OpenFileDialog()
        Me.btn_Export = New System.Windows.Forms.Button()
        Me.lbl_Destination = New System.Windows.Forms.Label()
        Me.lbl_Source = New System.Windows.Forms.Label()
        Me.tb_DestinationFile = New System.Windows.Forms.TextBox()
        Me.tb_SourceFile = New System.Windows.Forms.TextBox()
        Me.btn_BrowseSource = New System.Windows.Forms.Button()
        Me.btn_BrowseDestination = New System.Windows.Forms.Button()
        Me.statusStrip_Main = New System.Windows.Forms.StatusStrip()
        Me.tssl_Main = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tb_Status = New System.Windows.Forms.TextBox()
        Me.sfd_Main = New System.Windows.Forms.SaveFileDialog()
        Me.statusStrip_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'ofd_Main
        '
        Me.ofd_Main.DefaultExt = "xml"
        Me.ofd_Main.FileName = "*_roles.xml"
        Me.ofd_Main.Filter = "Roles XML|*_roles.xml|All Files|*.*"
        Me.ofd_Main.RestoreDirectory = True
        Me.ofd_Main.SupportMultiDottedExtensions = True
        Me.ofd_Main.Title = "Select Roles XML"
        '
        'btn_Export
        '
        Me.btn_Export.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btn_Export.Enabled = False
        Me.btn_Export.Location = New System.Drawing.Point(500, 192)
        Me.btn_Export.Name = "btn_Export"
        Me.btn_Export.Size = New System.Drawing.Size(75, 23)
        Me.btn_Export.TabIndex = 3
        Me.btn_Export.Text = "&Export"
        Me.btn_Export.UseVisualStyleBackColor = True
        '
        'lbl_Destination
        '
        Me.lbl_Destination.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Destination.Location = New System.Drawing.Point(3, 41)
        Me.lbl_Destination.Name = "lbl_Destination"
        Me.lbl_Destination.Size = New System.Drawing.Size(70, 23)
        Me.lbl_Destination.TabIndex = 19
        Me.lbl_Destination.Text = "Destination"
        Me.lbl_Destination.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Source
        '
        Me.lbl_Source.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Source.Location = New System.Drawing.Point(3, 10)
        Me.lbl_Source.Name = "lbl_Source"
        Me.lbl_Source.Size = New System.Drawing.Size(79, 23)
        Me.lbl_Source.TabIndex = 18
        Me.lbl_Source.Text = "Source XML"
        Me.lbl_Source.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tb_DestinationFile
        '
        Me.tb_DestinationFile.Location = New System.Drawing.Point(88, 43)
        Me.tb_DestinationFile.Name = "tb_DestinationFile"
        Me.tb_DestinationFile.ReadOnly = True
        Me.tb_DestinationFile.Size = New System.Drawing.Size(406, 20)
        Me.tb_DestinationFile.TabIndex = 17
        Me.tb_DestinationFile.TabStop = False
        '
        'tb_SourceFile
        '
        Me.tb_SourceFile.Location = New System.Drawing.Point(88, 12)
        Me.tb_SourceFile.Name = "tb_SourceFile"
        Me.tb_SourceFile.ReadOnly = True
        Me.tb_SourceFile.Size = New System.Drawing.Size(406, 20)
        Me.tb_SourceFile.TabIndex = 16
        Me.tb_SourceFile.TabStop = False
        '
        'btn_BrowseSource
        '
        Me.btn_BrowseSource.Location = New System.Drawing.Point(500, 12)
        Me.btn_BrowseSource.Name = "btn_BrowseSource"
        Me.btn_BrowseSource.Size = New System.Drawing.Size(75, 23)
        Me.btn_BrowseSource.TabIndex = 1
        Me.btn_BrowseSource.Text = "&Browse"
        Me.btn_BrowseSource.UseVisualStyleBackColor = True
        '
        'btn_BrowseDestination
        '
        Me.btn_BrowseDestination.Location = New System.Drawing.Point(500, 41)
        Me.btn_BrowseDestination.Name = "btn_BrowseDestination"
        Me.btn_BrowseDestination.Size = New System.Drawing.Size(75, 23)
        Me.btn_BrowseDestination.TabIndex = 2
        Me.btn_BrowseDestination.Text = "B&rowse"
        Me.btn_BrowseDestination.UseVisualStyleBackColor = True
        '
        'statusStrip_Main
        '
        Me.statusStrip_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssl_Main})
        Me.statusStrip_Main.Location = New System.Drawing.Point(0, 226)
        Me.statusStrip_Main.Name = "statusStrip_Main"
        Me.statusStrip_Main.Size = New System.Drawing.Size(581, 22)
        Me.statusStrip_Main.TabIndex = 12
        Me.statusStrip_Main.Text = "StatusStrip1"
        '
        'tssl_Main
        '
        Me.tssl_Main.Name = "tssl_Main"
        Me.tssl_Main.Size = New System.Drawing.Size(62, 17)
        Me.tssl_Main.Text = "Not Ready"
        '
        'tb_Status
        '
        Me.tb_Status.Location = New System.Drawing.Point(6, 69)
        Me.tb_Status.Multiline = True
        Me.tb_Status.Name = "tb_Status"
        Me.tb_Status.ReadOnly = True
        Me.tb_Status.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_Status.Size = New System.Drawing.Size(488, 146)
        Me.tb_Status.TabIndex = 20
        Me.tb_Status.TabStop = False
        '
        'sfd_Main
        '
        Me.sfd_Main.DefaultExt = "csv"
        Me.sfd_Main.Filter = "csv Files|*.csv|All Files|*.*"
        Me.sfd_Main.RestoreDirectory = True
        Me.sfd_Main.SupportMultiDottedExtensions = True
        '
        'frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(581, 248)
        Me.Controls.Add(Me.tb_Status)
        Me.Controls.Add(Me.btn_Export)
        Me.Controls.Add(Me.lbl_Destination)
        Me.Controls.Add(Me.lbl_Source)
        Me.Controls.Add(Me.tb_DestinationFile)
        Me.Controls.Add(Me.tb_SourceFile)
        Me.Controls.Add(Me.btn_BrowseSource)
        Me.Controls.Add(Me.btn_BrowseDestination)
        Me.Controls.Add(Me.statusStrip_Main)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frm_Main"
        Me.Text = "PXObjects to CSV"
        Me.statusStrip_Main.ResumeLayout(False)
        Me.statusStrip_Main.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ofd_Main As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn_Export As System.Windows.Forms.Button
    Friend WithEvents lbl_Destination As System.Windows.Forms.Label
    Friend WithEvents lbl_Source As System.Windows.Forms.Label
    Friend WithEvents tb_DestinationFile As System.Windows.Forms.TextBox
    Friend WithEvents tb_SourceFile As System.Windows.Forms.TextBox
    Friend WithEvents btn_BrowseSource As System.Windows.Forms.Button
    Friend WithEvents btn_BrowseDestination As System.Windows.Forms.Button
    Friend WithEvents statusStrip_Main As System.Windows.Forms.StatusStrip
    Friend WithEvents tssl_Main As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tb_Status As System.Windows.Forms.TextBox
    Friend WithEvents sfd_Main As System.Windows.Forms.SaveFileDialog

End Class
