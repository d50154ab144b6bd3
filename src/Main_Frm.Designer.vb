<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Frm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Frm))
        Me.picCol_1 = New System.Windows.Forms.PictureBox()
        Me.picCol_3 = New System.Windows.Forms.PictureBox()
        Me.picCol_2 = New System.Windows.Forms.PictureBox()
        Me.picCol_4 = New System.Windows.Forms.PictureBox()
        CType(Me.picCol_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCol_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCol_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCol_4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picCol_1
        '
        Me.picCol_1.BackColor = System.Drawing.Color.Black
        Me.picCol_1.BackgroundImage = CType(resources.GetObject("picCol_1.BackgroundImage"), System.Drawing.Image)
        Me.picCol_1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picCol_1.Location = New System.Drawing.Point(8, 8)
        Me.picCol_1.Name = "picCol_1"
        Me.picCol_1.Size = New System.Drawing.Size(250, 84)
        Me.picCol_1.TabIndex = 0
        Me.picCol_1.TabStop = False
        '
        'picCol_3
        '
        Me.picCol_3.BackColor = System.Drawing.Color.Black
        Me.picCol_3.BackgroundImage = CType(resources.GetObject("picCol_3.BackgroundImage"), System.Drawing.Image)
        Me.picCol_3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picCol_3.Location = New System.Drawing.Point(508, 8)
        Me.picCol_3.Name = "picCol_3"
        Me.picCol_3.Size = New System.Drawing.Size(250, 84)
        Me.picCol_3.TabIndex = 1
        Me.picCol_3.TabStop = False
        '
        'picCol_2
        '
        Me.picCol_2.BackColor = System.Drawing.Color.Black
        Me.picCol_2.BackgroundImage = CType(resources.GetObject("picCol_2.BackgroundImage"), System.Drawing.Image)
        Me.picCol_2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picCol_2.Location = New System.Drawing.Point(258, 8)
        Me.picCol_2.Name = "picCol_2"
        Me.picCol_2.Size = New System.Drawing.Size(250, 84)
        Me.picCol_2.TabIndex = 2
        Me.picCol_2.TabStop = False
        '
        'picCol_4
        '
        Me.picCol_4.BackColor = System.Drawing.Color.Black
        Me.picCol_4.BackgroundImage = CType(resources.GetObject("picCol_4.BackgroundImage"), System.Drawing.Image)
        Me.picCol_4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picCol_4.Location = New System.Drawing.Point(758, 8)
        Me.picCol_4.Name = "picCol_4"
        Me.picCol_4.Size = New System.Drawing.Size(250, 84)
        Me.picCol_4.TabIndex = 3
        Me.picCol_4.TabStop = False
        '
        'Main_Frm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1016, 100)
        Me.Controls.Add(Me.picCol_4)
        Me.Controls.Add(Me.picCol_2)
        Me.Controls.Add(Me.picCol_3)
        Me.Controls.Add(Me.picCol_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main_Frm"
        Me.Text = "Form1"
        CType(Me.picCol_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCol_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCol_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCol_4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picCol_1 As System.Windows.Forms.PictureBox
    Friend WithEvents picCol_3 As System.Windows.Forms.PictureBox
    Friend WithEvents picCol_2 As System.Windows.Forms.PictureBox
    Friend WithEvents picCol_4 As System.Windows.Forms.PictureBox

End Class
