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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtNumImages = New System.Windows.Forms.TextBox()
        Me.lblNumOfImages = New System.Windows.Forms.Label()
        Me.lblSavePath = New System.Windows.Forms.Label()
        Me.txtSavePath = New System.Windows.Forms.TextBox()
        Me.lblGetURL = New System.Windows.Forms.Label()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.lstLogs = New System.Windows.Forms.ListBox()
        Me.btnFetch = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.txtNumImages)
        Me.Panel1.Controls.Add(Me.btnFetch)
        Me.Panel1.Controls.Add(Me.lblNumOfImages)
        Me.Panel1.Controls.Add(Me.lblSavePath)
        Me.Panel1.Controls.Add(Me.txtSavePath)
        Me.Panel1.Controls.Add(Me.lblGetURL)
        Me.Panel1.Controls.Add(Me.txtURL)
        Me.Panel1.Location = New System.Drawing.Point(8, 1)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(714, 82)
        Me.Panel1.TabIndex = 0
        '
        'txtNumImages
        '
        Me.txtNumImages.BackColor = System.Drawing.Color.Black
        Me.txtNumImages.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNumImages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtNumImages.Location = New System.Drawing.Point(388, 58)
        Me.txtNumImages.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNumImages.Name = "txtNumImages"
        Me.txtNumImages.Size = New System.Drawing.Size(63, 19)
        Me.txtNumImages.TabIndex = 8
        '
        'lblNumOfImages
        '
        Me.lblNumOfImages.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblNumOfImages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblNumOfImages.Location = New System.Drawing.Point(452, 58)
        Me.lblNumOfImages.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNumOfImages.Name = "lblNumOfImages"
        Me.lblNumOfImages.Size = New System.Drawing.Size(255, 22)
        Me.lblNumOfImages.TabIndex = 5
        Me.lblNumOfImages.Text = "Number of Images in Layout"
        '
        'lblSavePath
        '
        Me.lblSavePath.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblSavePath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblSavePath.Location = New System.Drawing.Point(452, 31)
        Me.lblSavePath.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSavePath.Name = "lblSavePath"
        Me.lblSavePath.Size = New System.Drawing.Size(255, 22)
        Me.lblSavePath.TabIndex = 3
        Me.lblSavePath.Text = "Save Images to ..."
        '
        'txtSavePath
        '
        Me.txtSavePath.BackColor = System.Drawing.Color.Black
        Me.txtSavePath.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSavePath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtSavePath.Location = New System.Drawing.Point(4, 31)
        Me.txtSavePath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSavePath.Name = "txtSavePath"
        Me.txtSavePath.Size = New System.Drawing.Size(447, 19)
        Me.txtSavePath.TabIndex = 2
        '
        'lblGetURL
        '
        Me.lblGetURL.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblGetURL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblGetURL.Location = New System.Drawing.Point(452, 4)
        Me.lblGetURL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGetURL.Name = "lblGetURL"
        Me.lblGetURL.Size = New System.Drawing.Size(255, 19)
        Me.lblGetURL.TabIndex = 1
        Me.lblGetURL.Text = "URL"
        '
        'txtURL
        '
        Me.txtURL.BackColor = System.Drawing.Color.Black
        Me.txtURL.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtURL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtURL.Location = New System.Drawing.Point(4, 4)
        Me.txtURL.Margin = New System.Windows.Forms.Padding(4)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(450, 19)
        Me.txtURL.TabIndex = 0
        '
        'lstLogs
        '
        Me.lstLogs.BackColor = System.Drawing.Color.Black
        Me.lstLogs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstLogs.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLogs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lstLogs.FormattingEnabled = True
        Me.lstLogs.ItemHeight = 16
        Me.lstLogs.Location = New System.Drawing.Point(12, 90)
        Me.lstLogs.Name = "lstLogs"
        Me.lstLogs.Size = New System.Drawing.Size(710, 112)
        Me.lstLogs.TabIndex = 5
        '
        'btnFetch
        '
        Me.btnFetch.BackgroundImage = My.Resources.Resources.fetch
        Me.btnFetch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnFetch.Location = New System.Drawing.Point(652, 11)
        Me.btnFetch.Name = "btnFetch"
        Me.btnFetch.Size = New System.Drawing.Size(55, 65)
        Me.btnFetch.TabIndex = 7
        Me.btnFetch.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(727, 208)
        Me.Controls.Add(Me.lstLogs)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "InstaGram Reader"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblGetURL As System.Windows.Forms.Label
    Friend WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents lblNumOfImages As System.Windows.Forms.Label
    Friend WithEvents lblSavePath As System.Windows.Forms.Label
    Friend WithEvents txtSavePath As System.Windows.Forms.TextBox
    Friend WithEvents lstLogs As System.Windows.Forms.ListBox
    Friend WithEvents btnFetch As System.Windows.Forms.Button
    Friend WithEvents txtNumImages As System.Windows.Forms.TextBox

End Class
