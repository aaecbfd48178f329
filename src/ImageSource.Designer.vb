<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageSource
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ahahaha = New System.Windows.Forms.PictureBox()
        Me.PowerUpImg = New System.Windows.Forms.PictureBox()
        Me.SpeedUp = New System.Windows.Forms.PictureBox()
        Me.Ready = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.ahahaha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PowerUpImg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpeedUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ready, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ahahaha
        '
        Me.ahahaha.BackColor = System.Drawing.Color.Black
        Me.ahahaha.Image = My.Resources.Resources.MainUI
        Me.ahahaha.Location = New System.Drawing.Point(847, 405)
        Me.ahahaha.Name = "ahahaha"
        Me.ahahaha.Size = New System.Drawing.Size(315, 371)
        Me.ahahaha.TabIndex = 7
        Me.ahahaha.TabStop = False
        '
        'PowerUpImg
        '
        Me.PowerUpImg.BackColor = System.Drawing.Color.Black
        Me.PowerUpImg.Image = My.Resources.Resources.PowerUp
        Me.PowerUpImg.Location = New System.Drawing.Point(496, 422)
        Me.PowerUpImg.Name = "PowerUpImg"
        Me.PowerUpImg.Size = New System.Drawing.Size(148, 95)
        Me.PowerUpImg.TabIndex = 6
        Me.PowerUpImg.TabStop = False
        '
        'SpeedUp
        '
        Me.SpeedUp.BackColor = System.Drawing.Color.Black
        Me.SpeedUp.Image = My.Resources.Resources.SpeedUp
        Me.SpeedUp.Location = New System.Drawing.Point(496, 523)
        Me.SpeedUp.Name = "SpeedUp"
        Me.SpeedUp.Size = New System.Drawing.Size(148, 95)
        Me.SpeedUp.TabIndex = 5
        Me.SpeedUp.TabStop = False
        '
        'Ready
        '
        Me.Ready.BackColor = System.Drawing.Color.Black
        Me.Ready.Image = My.Resources.Resources.Ready
        Me.Ready.Location = New System.Drawing.Point(496, 624)
        Me.Ready.Name = "Ready"
        Me.Ready.Size = New System.Drawing.Size(148, 95)
        Me.Ready.TabIndex = 4
        Me.Ready.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.Black
        Me.PictureBox4.Image = My.Resources.Resources.UI
        Me.PictureBox4.Location = New System.Drawing.Point(903, -2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(315, 371)
        Me.PictureBox4.TabIndex = 3
        Me.PictureBox4.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Black
        Me.PictureBox3.Image = My.Resources.Resources.Descrip
        Me.PictureBox3.Location = New System.Drawing.Point(496, 321)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(148, 95)
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Black
        Me.PictureBox2.Image = My.Resources.Resources._Char
        Me.PictureBox2.Location = New System.Drawing.Point(496, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(401, 303)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PictureBox1.Image = My.Resources.Resources.betatest
        Me.PictureBox1.Location = New System.Drawing.Point(3, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(487, 639)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ImageSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1105, 819)
        Me.Controls.Add(Me.ahahaha)
        Me.Controls.Add(Me.PowerUpImg)
        Me.Controls.Add(Me.SpeedUp)
        Me.Controls.Add(Me.Ready)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "ImageSource"
        Me.Text = "ImageSource"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        CType(Me.ahahaha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PowerUpImg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpeedUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ready, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Ready As System.Windows.Forms.PictureBox
    Friend WithEvents SpeedUp As System.Windows.Forms.PictureBox
    Friend WithEvents PowerUpImg As System.Windows.Forms.PictureBox
    Friend WithEvents ahahaha As System.Windows.Forms.PictureBox
End Class
