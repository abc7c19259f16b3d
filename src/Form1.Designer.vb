<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnsave2 = New System.Windows.Forms.Button()
        Me.btnload = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnclear = New System.Windows.Forms.Button()
        Me.btnsave = New System.Windows.Forms.Button()
        Me.btnunshorten = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txttoshorten = New System.Windows.Forms.RichTextBox()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.svfldlg = New System.Windows.Forms.SaveFileDialog()
        Me.opnfldlg = New System.Windows.Forms.OpenFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tmrupdate = New System.Windows.Forms.Timer(Me.components)
        Me.Shortened = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unshortened = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnsave2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnload)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnclear)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnsave)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnunshorten)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txttoshorten)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.WebBrowser1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1074, 692)
        Me.SplitContainer1.SplitterDistance = 563
        Me.SplitContainer1.TabIndex = 0
        '
        'btnsave2
        '
        Me.btnsave2.Location = New System.Drawing.Point(158, 269)
        Me.btnsave2.Name = "btnsave2"
        Me.btnsave2.Size = New System.Drawing.Size(91, 34)
        Me.btnsave2.TabIndex = 17
        Me.btnsave2.Text = "UnShorten Selected rows"
        Me.btnsave2.UseVisualStyleBackColor = True
        '
        'btnload
        '
        Me.btnload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnload.Location = New System.Drawing.Point(475, 91)
        Me.btnload.Name = "btnload"
        Me.btnload.Size = New System.Drawing.Size(75, 41)
        Me.btnload.TabIndex = 16
        Me.btnload.Text = "Load url's from txt"
        Me.btnload.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Shortened, Me.Unshortened})
        Me.DataGridView1.Location = New System.Drawing.Point(51, 373)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(407, 291)
        Me.DataGridView1.TabIndex = 15
        '
        'btnclear
        '
        Me.btnclear.Location = New System.Drawing.Point(367, 268)
        Me.btnclear.Name = "btnclear"
        Me.btnclear.Size = New System.Drawing.Size(91, 34)
        Me.btnclear.TabIndex = 13
        Me.btnclear.Text = "Clear grid"
        Me.btnclear.UseVisualStyleBackColor = True
        '
        'btnsave
        '
        Me.btnsave.Location = New System.Drawing.Point(264, 268)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(91, 35)
        Me.btnsave.TabIndex = 12
        Me.btnsave.Text = "Save as csv"
        Me.btnsave.UseVisualStyleBackColor = True
        '
        'btnunshorten
        '
        Me.btnunshorten.Location = New System.Drawing.Point(51, 269)
        Me.btnunshorten.Name = "btnunshorten"
        Me.btnunshorten.Size = New System.Drawing.Size(91, 35)
        Me.btnunshorten.TabIndex = 11
        Me.btnunshorten.Text = "Go!"
        Me.btnunshorten.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "List of url's to do:"
        '
        'txttoshorten
        '
        Me.txttoshorten.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txttoshorten.Location = New System.Drawing.Point(51, 39)
        Me.txttoshorten.Name = "txttoshorten"
        Me.txttoshorten.Size = New System.Drawing.Size(407, 199)
        Me.txttoshorten.TabIndex = 9
        Me.txttoshorten.Text = ""
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScriptErrorsSuppressed = True
        Me.WebBrowser1.Size = New System.Drawing.Size(507, 692)
        Me.WebBrowser1.TabIndex = 0
        Me.WebBrowser1.Url = New System.Uri("http://www.splinterware.com/cgi-bin/count_all_links.cgi?URL=http://update.example/uploa" & _
        "d.php", System.UriKind.Absolute)
        '
        'opnfldlg
        '
        Me.opnfldlg.FileName = "result.txt"
        '
        'tmrupdate
        '
        Me.tmrupdate.Interval = 1000
        '
        'Shortened
        '
        Me.Shortened.HeaderText = "Shortened"
        Me.Shortened.Name = "Shortened"
        Me.Shortened.Width = 155
        '
        'Unshortened
        '
        Me.Unshortened.HeaderText = "Unshortened"
        Me.Unshortened.Name = "Unshortened"
        Me.Unshortened.Width = 205
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1074, 692)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Url unshorterner for hosters"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnsave2 As System.Windows.Forms.Button
    Friend WithEvents btnload As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnclear As System.Windows.Forms.Button
    Friend WithEvents btnsave As System.Windows.Forms.Button
    Friend WithEvents btnunshorten As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txttoshorten As System.Windows.Forms.RichTextBox
    Friend WithEvents svfldlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents opnfldlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents tmrupdate As System.Windows.Forms.Timer
    Friend WithEvents Shortened As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Unshortened As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
