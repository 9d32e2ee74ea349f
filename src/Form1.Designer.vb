<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnUmstellungStarten = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.StatusBox = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtprotokollpfad = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'btnUmstellungStarten
        '
        Me.btnUmstellungStarten.Location = New System.Drawing.Point(23, 32)
        Me.btnUmstellungStarten.Name = "btnUmstellungStarten"
        Me.btnUmstellungStarten.Size = New System.Drawing.Size(537, 23)
        Me.btnUmstellungStarten.TabIndex = 0
        Me.btnUmstellungStarten.Text = "Umstellung starten"
        Me.btnUmstellungStarten.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.LightCoral
        Me.Button2.Location = New System.Drawing.Point(23, 61)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(537, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Tool beenden"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'StatusBox
        '
        Me.StatusBox.Location = New System.Drawing.Point(23, 105)
        Me.StatusBox.Name = "StatusBox"
        Me.StatusBox.Size = New System.Drawing.Size(537, 206)
        Me.StatusBox.TabIndex = 2
        Me.StatusBox.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(37, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Status"
        '
        'txtprotokollpfad
        '
        Me.txtprotokollpfad.Location = New System.Drawing.Point(326, 346)
        Me.txtprotokollpfad.Name = "txtprotokollpfad"
        Me.txtprotokollpfad.Size = New System.Drawing.Size(234, 20)
        Me.txtprotokollpfad.TabIndex = 10
        Me.txtprotokollpfad.Text = "\\fileserver.example\swupdate\jre-umstellung"
        Me.txtprotokollpfad.Visible = False
        '
        'Timer1
        '
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(326, 317)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(247, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "NW Umstellung"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(23, 317)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(297, 265)
        Me.TreeView1.TabIndex = 12
        Me.TreeView1.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 424)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtprotokollpfad)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StatusBox)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.btnUmstellungStarten)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "SWExecute - Umstellung"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnUmstellungStarten As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents StatusBox As RichTextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtprotokollpfad As TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As Button
    Friend WithEvents TreeView1 As TreeView
End Class
