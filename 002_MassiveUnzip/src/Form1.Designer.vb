<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btnUnzip As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tsPB1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsSB1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsPB2 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents bgUnpackMassive As MassiveUncompress
    Friend WithEvents bgUnzipFile As ComprUtils.UnZip
    Friend WithEvents bgUnrarFile As ComprUtils.UnRar
    Friend WithEvents fbd1 As System.Windows.Forms.FolderBrowserDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.btn1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btn2 = New System.Windows.Forms.Button
        Me.btnUnzip = New System.Windows.Forms.Button
        Me.fbd1 = New System.Windows.Forms.FolderBrowserDialog
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.tsSB1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsPB1 = New System.Windows.Forms.ToolStripProgressBar
        Me.tsPB2 = New System.Windows.Forms.ToolStripProgressBar
        Me.bgUnpackMassive = New MassiveUnzip.MassiveUncompress
        Me.bgUnzipFile = New ComprUtils.UnZip
        Me.bgUnrarFile = New ComprUtils.UnRar
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(8, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(490, 20)
        Me.TextBox1.TabIndex = 0
        '
        'btn1
        '
        Me.btn1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn1.Location = New System.Drawing.Point(504, 40)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(24, 23)
        Me.btn1.TabIndex = 2
        Me.btn1.Text = "..."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Source folder"
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Location = New System.Drawing.Point(8, 104)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(490, 20)
        Me.TextBox2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Destination folder"
        '
        'btn2
        '
        Me.btn2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn2.Location = New System.Drawing.Point(504, 104)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(24, 23)
        Me.btn2.TabIndex = 2
        Me.btn2.Text = "..."
        '
        'btnUnzip
        '
        Me.btnUnzip.Location = New System.Drawing.Point(195, 145)
        Me.btnUnzip.Name = "btnUnzip"
        Me.btnUnzip.Size = New System.Drawing.Size(149, 23)
        Me.btnUnzip.TabIndex = 4
        Me.btnUnzip.Text = "Unpack files"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsSB1, Me.tsPB1, Me.tsPB2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 192)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(540, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsSB1
        '
        Me.tsSB1.Name = "tsSB1"
        Me.tsSB1.Size = New System.Drawing.Size(525, 17)
        Me.tsSB1.Spring = True
        '
        'tsPB1
        '
        Me.tsPB1.Name = "tsPB1"
        Me.tsPB1.Size = New System.Drawing.Size(100, 16)
        Me.tsPB1.Step = 1
        Me.tsPB1.Visible = False
        '
        'tsPB2
        '
        Me.tsPB2.Name = "tsPB2"
        Me.tsPB2.Size = New System.Drawing.Size(100, 16)
        Me.tsPB2.Visible = False
        '
        'bgUnpackMassive
        '
        Me.bgUnpackMassive.SourceDir = Nothing
        Me.bgUnpackMassive.TargetDir = Nothing
        Me.bgUnpackMassive.TestMode = False
        Me.bgUnpackMassive.UnRar = Nothing
        Me.bgUnpackMassive.Unzip = Nothing
        Me.bgUnpackMassive.WorkerReportsProgress = True
        Me.bgUnpackMassive.WorkerSupportsCancellation = True
        '
        'bgUnzipFile
        '
        Me.bgUnzipFile.PackFilename = Nothing
        Me.bgUnzipFile.TargetDir = Nothing
        Me.bgUnzipFile.WorkerReportsProgress = True
        '
        'bgUnrarFile
        '
        Me.bgUnrarFile.PackFilename = Nothing
        Me.bgUnrarFile.TargetDir = Nothing
        Me.bgUnrarFile.WorkerReportsProgress = True
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(540, 214)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnUnzip)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btn2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Northwind Tools - Recursively extract zip and rar files"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
