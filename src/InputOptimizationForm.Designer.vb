<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputOptimizationForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LabelAnzahl = New System.Windows.Forms.Label
        Me.NumericAnzahl = New System.Windows.Forms.NumericUpDown
        Me.CheckBoxTotal = New System.Windows.Forms.CheckBox
        Me.LabelKorrGew = New System.Windows.Forms.Label
        Me.NumericKorrGew = New System.Windows.Forms.NumericUpDown
        Me.LabelAnzGew = New System.Windows.Forms.Label
        Me.NumericAnzGew = New System.Windows.Forms.NumericUpDown
        Me.CheckBoxLernverlauf = New System.Windows.Forms.CheckBox
        Me.ButtonAbschalten = New System.Windows.Forms.Button
        Me.GroupBoxZuordnung = New System.Windows.Forms.GroupBox
        Me.GridZuordnung = New System.Windows.Forms.DataGridView
        Me.GroupBoxErgebnis = New System.Windows.Forms.GroupBox
        Me.GridErgebnis = New System.Windows.Forms.DataGridView
        Me.Panel1.SuspendLayout()
        CType(Me.NumericAnzahl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericKorrGew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericAnzGew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxZuordnung.SuspendLayout()
        CType(Me.GridZuordnung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxErgebnis.SuspendLayout()
        CType(Me.GridErgebnis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelAnzahl)
        Me.Panel1.Controls.Add(Me.NumericAnzahl)
        Me.Panel1.Controls.Add(Me.CheckBoxTotal)
        Me.Panel1.Controls.Add(Me.LabelKorrGew)
        Me.Panel1.Controls.Add(Me.NumericKorrGew)
        Me.Panel1.Controls.Add(Me.LabelAnzGew)
        Me.Panel1.Controls.Add(Me.NumericAnzGew)
        Me.Panel1.Controls.Add(Me.CheckBoxLernverlauf)
        Me.Panel1.Controls.Add(Me.ButtonAbschalten)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(720, 75)
        Me.Panel1.TabIndex = 0
        '
        'LabelAnzahl
        '
        Me.LabelAnzahl.Location = New System.Drawing.Point(12, 12)
        Me.LabelAnzahl.Name = "LabelAnzahl"
        Me.LabelAnzahl.Size = New System.Drawing.Size(170, 20)
        Me.LabelAnzahl.TabIndex = 0
        '
        'NumericAnzahl
        '
        Me.NumericAnzahl.Location = New System.Drawing.Point(185, 10)
        Me.NumericAnzahl.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericAnzahl.Name = "NumericAnzahl"
        Me.NumericAnzahl.Size = New System.Drawing.Size(60, 20)
        Me.NumericAnzahl.TabIndex = 1
        Me.NumericAnzahl.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CheckBoxTotal
        '
        Me.CheckBoxTotal.Location = New System.Drawing.Point(12, 42)
        Me.CheckBoxTotal.Name = "CheckBoxTotal"
        Me.CheckBoxTotal.Size = New System.Drawing.Size(233, 20)
        Me.CheckBoxTotal.TabIndex = 2
        '
        'LabelKorrGew
        '
        Me.LabelKorrGew.Location = New System.Drawing.Point(260, 12)
        Me.LabelKorrGew.Name = "LabelKorrGew"
        Me.LabelKorrGew.Size = New System.Drawing.Size(170, 20)
        Me.LabelKorrGew.TabIndex = 3
        '
        'NumericKorrGew
        '
        Me.NumericKorrGew.DecimalPlaces = 1
        Me.NumericKorrGew.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumericKorrGew.Location = New System.Drawing.Point(433, 10)
        Me.NumericKorrGew.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericKorrGew.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.NumericKorrGew.Name = "NumericKorrGew"
        Me.NumericKorrGew.Size = New System.Drawing.Size(60, 20)
        Me.NumericKorrGew.TabIndex = 4
        '
        'LabelAnzGew
        '
        Me.LabelAnzGew.Location = New System.Drawing.Point(260, 42)
        Me.LabelAnzGew.Name = "LabelAnzGew"
        Me.LabelAnzGew.Size = New System.Drawing.Size(170, 20)
        Me.LabelAnzGew.TabIndex = 5
        '
        'NumericAnzGew
        '
        Me.NumericAnzGew.DecimalPlaces = 1
        Me.NumericAnzGew.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumericAnzGew.Location = New System.Drawing.Point(433, 40)
        Me.NumericAnzGew.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericAnzGew.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.NumericAnzGew.Name = "NumericAnzGew"
        Me.NumericAnzGew.Size = New System.Drawing.Size(60, 20)
        Me.NumericAnzGew.TabIndex = 6
        '
        'CheckBoxLernverlauf
        '
        Me.CheckBoxLernverlauf.Location = New System.Drawing.Point(510, 12)
        Me.CheckBoxLernverlauf.Name = "CheckBoxLernverlauf"
        Me.CheckBoxLernverlauf.Size = New System.Drawing.Size(195, 20)
        Me.CheckBoxLernverlauf.TabIndex = 7
        '
        'ButtonAbschalten
        '
        Me.ButtonAbschalten.Location = New System.Drawing.Point(510, 36)
        Me.ButtonAbschalten.Name = "ButtonAbschalten"
        Me.ButtonAbschalten.Size = New System.Drawing.Size(195, 30)
        Me.ButtonAbschalten.TabIndex = 8
        Me.ButtonAbschalten.UseVisualStyleBackColor = True
        '
        'GroupBoxZuordnung
        '
        Me.GroupBoxZuordnung.Controls.Add(Me.GridZuordnung)
        Me.GroupBoxZuordnung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxZuordnung.Location = New System.Drawing.Point(0, 75)
        Me.GroupBoxZuordnung.Name = "GroupBoxZuordnung"
        Me.GroupBoxZuordnung.Size = New System.Drawing.Size(720, 200)
        Me.GroupBoxZuordnung.TabIndex = 1
        Me.GroupBoxZuordnung.TabStop = False
        '
        'GridZuordnung
        '
        Me.GridZuordnung.AllowUserToAddRows = False
        Me.GridZuordnung.AllowUserToDeleteRows = False
        Me.GridZuordnung.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridZuordnung.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.GridZuordnung.Name = "GridZuordnung"
        Me.GridZuordnung.RowHeadersVisible = False
        Me.GridZuordnung.TabIndex = 0
        '
        'GroupBoxErgebnis
        '
        Me.GroupBoxErgebnis.Controls.Add(Me.GridErgebnis)
        Me.GroupBoxErgebnis.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBoxErgebnis.Location = New System.Drawing.Point(0, 275)
        Me.GroupBoxErgebnis.Name = "GroupBoxErgebnis"
        Me.GroupBoxErgebnis.Size = New System.Drawing.Size(720, 180)
        Me.GroupBoxErgebnis.TabIndex = 2
        Me.GroupBoxErgebnis.TabStop = False
        '
        'GridErgebnis
        '
        Me.GridErgebnis.AllowUserToAddRows = False
        Me.GridErgebnis.AllowUserToDeleteRows = False
        Me.GridErgebnis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridErgebnis.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.GridErgebnis.Name = "GridErgebnis"
        Me.GridErgebnis.ReadOnly = True
        Me.GridErgebnis.RowHeadersVisible = False
        Me.GridErgebnis.TabIndex = 0
        '
        'InputOptimizationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 455)
        Me.Controls.Add(Me.GroupBoxZuordnung)
        Me.Controls.Add(Me.GroupBoxErgebnis)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "InputOptimizationForm"
        Me.Text = "InputOptimizationForm"
        Me.Panel1.ResumeLayout(False)
        CType(Me.NumericAnzahl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericKorrGew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericAnzGew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxZuordnung.ResumeLayout(False)
        CType(Me.GridZuordnung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxErgebnis.ResumeLayout(False)
        CType(Me.GridErgebnis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelAnzahl As System.Windows.Forms.Label
    Friend WithEvents NumericAnzahl As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxTotal As System.Windows.Forms.CheckBox
    Friend WithEvents LabelKorrGew As System.Windows.Forms.Label
    Friend WithEvents NumericKorrGew As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelAnzGew As System.Windows.Forms.Label
    Friend WithEvents NumericAnzGew As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxLernverlauf As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonAbschalten As System.Windows.Forms.Button
    Friend WithEvents GroupBoxZuordnung As System.Windows.Forms.GroupBox
    Friend WithEvents GridZuordnung As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBoxErgebnis As System.Windows.Forms.GroupBox
    Friend WithEvents GridErgebnis As System.Windows.Forms.DataGridView
End Class
