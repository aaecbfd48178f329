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
        Me.MainUI = New System.Windows.Forms.PictureBox()
        Me.PowerUpImg = New System.Windows.Forms.PictureBox()
        Me.SpeedUp = New System.Windows.Forms.PictureBox()
        Me.Ready = New System.Windows.Forms.PictureBox()
        Me.DesignerUI = New System.Windows.Forms.PictureBox()
        Me.Description = New System.Windows.Forms.PictureBox()
        Me.Character = New System.Windows.Forms.PictureBox()
        Me.Tiles = New System.Windows.Forms.PictureBox()
        CType(Me.MainUI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PowerUpImg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpeedUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ready, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DesignerUI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Description, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Character, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainUI
        '
        Me.MainUI.BackColor = System.Drawing.Color.Black
        Me.MainUI.Image = My.Resources.Resources.MainUI
        Me.MainUI.Location = New System.Drawing.Point(847, 405)
        Me.MainUI.Name = "MainUI"
        Me.MainUI.Size = New System.Drawing.Size(315, 371)
        Me.MainUI.TabIndex = 7
        Me.MainUI.TabStop = False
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
        'DesignerUI
        '
        Me.DesignerUI.BackColor = System.Drawing.Color.Black
        Me.DesignerUI.Image = My.Resources.Resources.UI
        Me.DesignerUI.Location = New System.Drawing.Point(903, -2)
        Me.DesignerUI.Name = "DesignerUI"
        Me.DesignerUI.Size = New System.Drawing.Size(315, 371)
        Me.DesignerUI.TabIndex = 3
        Me.DesignerUI.TabStop = False
        '
        'Description
        '
        Me.Description.BackColor = System.Drawing.Color.Black
        Me.Description.Image = My.Resources.Resources.Descrip
        Me.Description.Location = New System.Drawing.Point(496, 321)
        Me.Description.Name = "Description"
        Me.Description.Size = New System.Drawing.Size(148, 95)
        Me.Description.TabIndex = 2
        Me.Description.TabStop = False
        '
        'Character
        '
        Me.Character.BackColor = System.Drawing.Color.Black
        Me.Character.Image = My.Resources.Resources._Char
        Me.Character.Location = New System.Drawing.Point(496, 12)
        Me.Character.Name = "Character"
        Me.Character.Size = New System.Drawing.Size(401, 303)
        Me.Character.TabIndex = 1
        Me.Character.TabStop = False
        '
        'Tiles
        '
        Me.Tiles.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Tiles.Image = My.Resources.Resources.betatest
        Me.Tiles.Location = New System.Drawing.Point(3, 12)
        Me.Tiles.Name = "Tiles"
        Me.Tiles.Size = New System.Drawing.Size(487, 639)
        Me.Tiles.TabIndex = 0
        Me.Tiles.TabStop = False
        '
        'ImageSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1105, 819)
        Me.Controls.Add(Me.MainUI)
        Me.Controls.Add(Me.PowerUpImg)
        Me.Controls.Add(Me.SpeedUp)
        Me.Controls.Add(Me.Ready)
        Me.Controls.Add(Me.DesignerUI)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.Character)
        Me.Controls.Add(Me.Tiles)
        Me.Name = "ImageSource"
        Me.Text = "ImageSource"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        CType(Me.MainUI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PowerUpImg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpeedUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ready, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DesignerUI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Description, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Character, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tiles As System.Windows.Forms.PictureBox
    Friend WithEvents Character As System.Windows.Forms.PictureBox
    Friend WithEvents Description As System.Windows.Forms.PictureBox
    Friend WithEvents DesignerUI As System.Windows.Forms.PictureBox
    Friend WithEvents Ready As System.Windows.Forms.PictureBox
    Friend WithEvents SpeedUp As System.Windows.Forms.PictureBox
    Friend WithEvents PowerUpImg As System.Windows.Forms.PictureBox
    Friend WithEvents MainUI As System.Windows.Forms.PictureBox
End Class
