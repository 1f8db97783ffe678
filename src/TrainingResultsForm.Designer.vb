<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrainingResultsForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ButtonScatterLern = New System.Windows.Forms.Button
        Me.ButtonVerlaufLern = New System.Windows.Forms.Button
        Me.ButtonScatterTest = New System.Windows.Forms.Button
        Me.ButtonVerlaufTest = New System.Windows.Forms.Button
        Me.ButtonLernExcel = New System.Windows.Forms.Button
        Me.ButtonTestExcel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DGV1 = New System.Windows.Forms.DataGridView
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.DGV2 = New System.Windows.Forms.DataGridView
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.DGV3 = New System.Windows.Forms.DataGridView
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGV2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGV3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ComboBox1)
        Me.Panel1.Controls.Add(Me.ButtonScatterLern)
        Me.Panel1.Controls.Add(Me.ButtonVerlaufLern)
        Me.Panel1.Controls.Add(Me.ButtonScatterTest)
        Me.Panel1.Controls.Add(Me.ButtonVerlaufTest)
        Me.Panel1.Controls.Add(Me.ButtonLernExcel)
        Me.Panel1.Controls.Add(Me.ButtonTestExcel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 455)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 105)
        Me.Panel1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ausgang"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(90, 11)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(250, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'ButtonScatterLern
        '
        Me.ButtonScatterLern.Location = New System.Drawing.Point(12, 40)
        Me.ButtonScatterLern.Name = "ButtonScatterLern"
        Me.ButtonScatterLern.Size = New System.Drawing.Size(176, 26)
        Me.ButtonScatterLern.TabIndex = 2
        Me.ButtonScatterLern.Text = "Streudiagramm Lernsatz"
        Me.ButtonScatterLern.UseVisualStyleBackColor = True
        '
        'ButtonVerlaufLern
        '
        Me.ButtonVerlaufLern.Location = New System.Drawing.Point(194, 40)
        Me.ButtonVerlaufLern.Name = "ButtonVerlaufLern"
        Me.ButtonVerlaufLern.Size = New System.Drawing.Size(176, 26)
        Me.ButtonVerlaufLern.TabIndex = 3
        Me.ButtonVerlaufLern.Text = "Zeitverlauf Lernsatz"
        Me.ButtonVerlaufLern.UseVisualStyleBackColor = True
        '
        'ButtonScatterTest
        '
        Me.ButtonScatterTest.Location = New System.Drawing.Point(376, 40)
        Me.ButtonScatterTest.Name = "ButtonScatterTest"
        Me.ButtonScatterTest.Size = New System.Drawing.Size(176, 26)
        Me.ButtonScatterTest.TabIndex = 4
        Me.ButtonScatterTest.Text = "Streudiagramm Testsatz"
        Me.ButtonScatterTest.UseVisualStyleBackColor = True
        '
        'ButtonVerlaufTest
        '
        Me.ButtonVerlaufTest.Location = New System.Drawing.Point(558, 40)
        Me.ButtonVerlaufTest.Name = "ButtonVerlaufTest"
        Me.ButtonVerlaufTest.Size = New System.Drawing.Size(176, 26)
        Me.ButtonVerlaufTest.TabIndex = 5
        Me.ButtonVerlaufTest.Text = "Zeitverlauf Testsatz"
        Me.ButtonVerlaufTest.UseVisualStyleBackColor = True
        '
        'ButtonLernExcel
        '
        Me.ButtonLernExcel.Location = New System.Drawing.Point(12, 72)
        Me.ButtonLernExcel.Name = "ButtonLernExcel"
        Me.ButtonLernExcel.Size = New System.Drawing.Size(176, 26)
        Me.ButtonLernExcel.TabIndex = 6
        Me.ButtonLernExcel.Text = "Lernsatz nach Excel"
        Me.ButtonLernExcel.UseVisualStyleBackColor = True
        '
        'ButtonTestExcel
        '
        Me.ButtonTestExcel.Location = New System.Drawing.Point(194, 72)
        Me.ButtonTestExcel.Name = "ButtonTestExcel"
        Me.ButtonTestExcel.Size = New System.Drawing.Size(176, 26)
        Me.ButtonTestExcel.TabIndex = 7
        Me.ButtonTestExcel.Text = "Testsatz nach Excel"
        Me.ButtonTestExcel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DGV1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(760, 140)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ausgangsknoten"
        '
        'DGV1
        '
        Me.DGV1.AllowUserToAddRows = False
        Me.DGV1.AllowUserToDeleteRows = False
        Me.DGV1.AllowUserToResizeRows = False
        Me.DGV1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV1.Location = New System.Drawing.Point(3, 16)
        Me.DGV1.Name = "DGV1"
        Me.DGV1.ReadOnly = True
        Me.DGV1.RowHeadersVisible = False
        Me.DGV1.Size = New System.Drawing.Size(754, 121)
        Me.DGV1.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DGV2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 140)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(760, 155)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lernsatzstatistik"
        '
        'DGV2
        '
        Me.DGV2.AllowUserToAddRows = False
        Me.DGV2.AllowUserToDeleteRows = False
        Me.DGV2.AllowUserToResizeRows = False
        Me.DGV2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV2.Location = New System.Drawing.Point(3, 16)
        Me.DGV2.Name = "DGV2"
        Me.DGV2.ReadOnly = True
        Me.DGV2.RowHeadersVisible = False
        Me.DGV2.Size = New System.Drawing.Size(754, 136)
        Me.DGV2.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.DGV3)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 295)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(760, 160)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Testsatzstatistik"
        '
        'DGV3
        '
        Me.DGV3.AllowUserToAddRows = False
        Me.DGV3.AllowUserToDeleteRows = False
        Me.DGV3.AllowUserToResizeRows = False
        Me.DGV3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV3.Location = New System.Drawing.Point(3, 16)
        Me.DGV3.Name = "DGV3"
        Me.DGV3.ReadOnly = True
        Me.DGV3.RowHeadersVisible = False
        Me.DGV3.Size = New System.Drawing.Size(754, 141)
        Me.DGV3.TabIndex = 0
        '
        'TrainingResultsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 560)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "TrainingResultsForm"
        Me.Text = "TrainingResultsForm"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DGV2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.DGV3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonScatterLern As System.Windows.Forms.Button
    Friend WithEvents ButtonVerlaufLern As System.Windows.Forms.Button
    Friend WithEvents ButtonScatterTest As System.Windows.Forms.Button
    Friend WithEvents ButtonVerlaufTest As System.Windows.Forms.Button
    Friend WithEvents ButtonLernExcel As System.Windows.Forms.Button
    Friend WithEvents ButtonTestExcel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DGV1 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DGV2 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DGV3 As System.Windows.Forms.DataGridView
End Class
