<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenError
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTInf As System.Windows.Forms.Label
    Friend WithEvents cmdInf2 As System.Windows.Forms.Button
    Friend WithEvents txtInf2 As System.Windows.Forms.TextBox
    Friend WithEvents lblTInf2 As System.Windows.Forms.Label
    Friend WithEvents ptcError As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents ImgMenError As System.Windows.Forms.ImageList
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents cmdMail As System.Windows.Forms.Button
    Friend WithEvents txtInf As System.Windows.Forms.TextBox
    Friend WithEvents txtInf1 As System.Windows.Forms.TextBox
    Friend WithEvents Img24 As System.Windows.Forms.ImageList
    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse en el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMenError))
        Me.lblTInf = New System.Windows.Forms.Label
        Me.cmdInf2 = New System.Windows.Forms.Button
        Me.txtInf2 = New System.Windows.Forms.TextBox
        Me.lblTInf2 = New System.Windows.Forms.Label
        Me.ptcError = New System.Windows.Forms.PictureBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.ImgMenError = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdMail = New System.Windows.Forms.Button
        Me.Img24 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.txtInf = New System.Windows.Forms.TextBox
        Me.txtInf1 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblTInf
        '
        Me.lblTInf.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTInf.Location = New System.Drawing.Point(10, 5)
        Me.lblTInf.Name = "lblTInf"
        Me.lblTInf.Size = New System.Drawing.Size(55, 15)
        Me.lblTInf.TabIndex = 0
        Me.lblTInf.Text = "Error :"
        '
        'cmdInf2
        '
        Me.cmdInf2.Location = New System.Drawing.Point(10, 145)
        Me.cmdInf2.Name = "cmdInf2"
        Me.cmdInf2.Size = New System.Drawing.Size(30, 28)
        Me.cmdInf2.TabIndex = 11
        Me.cmdInf2.Text = "<<"
        '
        'txtInf2
        '
        Me.txtInf2.Location = New System.Drawing.Point(10, 180)
        Me.txtInf2.Multiline = True
        Me.txtInf2.Name = "txtInf2"
        Me.txtInf2.ReadOnly = True
        Me.txtInf2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInf2.Size = New System.Drawing.Size(435, 275)
        Me.txtInf2.TabIndex = 12
        Me.txtInf2.Text = ""
        '
        'lblTInf2
        '
        Me.lblTInf2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTInf2.Location = New System.Drawing.Point(45, 150)
        Me.lblTInf2.Name = "lblTInf2"
        Me.lblTInf2.Size = New System.Drawing.Size(125, 20)
        Me.lblTInf2.TabIndex = 13
        Me.lblTInf2.Text = "Informacion del Error"
        '
        'ptcError
        '
        Me.ptcError.Image = CType(resources.GetObject("ptcError.Image"), System.Drawing.Image)
        Me.ptcError.Location = New System.Drawing.Point(395, 30)
        Me.ptcError.Name = "ptcError"
        Me.ptcError.Size = New System.Drawing.Size(35, 30)
        Me.ptcError.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ptcError.TabIndex = 14
        Me.ptcError.TabStop = False
        '
        'cmdSalir
        '
        Me.cmdSalir.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSalir.ImageIndex = 1
        Me.cmdSalir.ImageList = Me.Img24
        Me.cmdSalir.Location = New System.Drawing.Point(370, 145)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(75, 30)
        Me.cmdSalir.TabIndex = 19
        Me.cmdSalir.Text = "Salir"
        Me.cmdSalir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImgMenError
        '
        Me.ImgMenError.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImgMenError.ImageStream = CType(resources.GetObject("ImgMenError.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgMenError.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdMail
        '
        Me.cmdMail.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdMail.ImageIndex = 0
        Me.cmdMail.ImageList = Me.Img24
        Me.cmdMail.Location = New System.Drawing.Point(215, 145)
        Me.cmdMail.Name = "cmdMail"
        Me.cmdMail.Size = New System.Drawing.Size(70, 28)
        Me.cmdMail.TabIndex = 20
        Me.cmdMail.Text = "Mail"
        Me.cmdMail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdMail.Visible = False
        '
        'Img24
        '
        Me.Img24.ImageSize = New System.Drawing.Size(24, 24)
        Me.Img24.ImageStream = CType(resources.GetObject("Img24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Img24.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button2
        '
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.ImageIndex = 0
        Me.Button2.ImageList = Me.Img24
        Me.Button2.Location = New System.Drawing.Point(85, 95)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 32)
        Me.Button2.TabIndex = 23
        Me.Button2.Text = "Mail"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.ImageIndex = 1
        Me.Button3.ImageList = Me.Img24
        Me.Button3.Location = New System.Drawing.Point(170, 95)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 32)
        Me.Button3.TabIndex = 22
        Me.Button3.Text = "Salir"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtInf
        '
        Me.txtInf.Location = New System.Drawing.Point(10, 25)
        Me.txtInf.Multiline = True
        Me.txtInf.Name = "txtInf"
        Me.txtInf.ReadOnly = True
        Me.txtInf.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInf.Size = New System.Drawing.Size(370, 45)
        Me.txtInf.TabIndex = 24
        Me.txtInf.Text = ""
        '
        'txtInf1
        '
        Me.txtInf1.Location = New System.Drawing.Point(10, 75)
        Me.txtInf1.Multiline = True
        Me.txtInf1.Name = "txtInf1"
        Me.txtInf1.ReadOnly = True
        Me.txtInf1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInf1.Size = New System.Drawing.Size(435, 65)
        Me.txtInf1.TabIndex = 25
        Me.txtInf1.Text = ""
        '
        'frmMenError
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(454, 460)
        Me.Controls.Add(Me.txtInf1)
        Me.Controls.Add(Me.ptcError)
        Me.Controls.Add(Me.lblTInf2)
        Me.Controls.Add(Me.txtInf2)
        Me.Controls.Add(Me.cmdInf2)
        Me.Controls.Add(Me.lblTInf)
        Me.Controls.Add(Me.cmdMail)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.txtInf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMenError"
        Me.Text = "Mensaje de Error"
        Me.ResumeLayout(False)

    End Sub

End Class
