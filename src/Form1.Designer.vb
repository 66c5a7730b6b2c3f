<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCrearBase = New System.Windows.Forms.Button
        Me.txtBase = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboInstancias = New System.Windows.Forms.ComboBox
        Me.LabelInfo = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Usuario = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Contrasena = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.dbMaster = New System.Windows.Forms.TextBox
        Me.btnSalir = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(53, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Instancia de SQL:"
        '
        'btnCrearBase
        '
        Me.btnCrearBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCrearBase.Location = New System.Drawing.Point(136, 174)
        Me.btnCrearBase.Name = "btnCrearBase"
        Me.btnCrearBase.Size = New System.Drawing.Size(75, 23)
        Me.btnCrearBase.TabIndex = 2
        Me.btnCrearBase.Text = "Crear base"
        Me.btnCrearBase.UseVisualStyleBackColor = True
        '
        'txtBase
        '
        Me.txtBase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBase.Location = New System.Drawing.Point(151, 91)
        Me.txtBase.Name = "txtBase"
        Me.txtBase.Size = New System.Drawing.Size(172, 20)
        Me.txtBase.TabIndex = 4
        Me.txtBase.Text = "Arb"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Nombre de la base:"
        '
        'cboInstancias
        '
        Me.cboInstancias.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboInstancias.FormattingEnabled = True
        Me.cboInstancias.Location = New System.Drawing.Point(151, 65)
        Me.cboInstancias.Name = "cboInstancias"
        Me.cboInstancias.Size = New System.Drawing.Size(299, 21)
        Me.cboInstancias.TabIndex = 6
        '
        'LabelInfo
        '
        Me.LabelInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelInfo.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelInfo.Location = New System.Drawing.Point(0, 228)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(503, 22)
        Me.LabelInfo.TabIndex = 7
        Me.LabelInfo.Text = "LabelInfo"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(99, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Usuario:"
        '
        'Usuario
        '
        Me.Usuario.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Usuario.Location = New System.Drawing.Point(151, 12)
        Me.Usuario.Name = "Usuario"
        Me.Usuario.Size = New System.Drawing.Size(172, 20)
        Me.Usuario.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(81, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Contraseña:"
        '
        'Contrasena
        '
        Me.Contrasena.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Contrasena.Location = New System.Drawing.Point(151, 39)
        Me.Contrasena.Name = "Contrasena"
        Me.Contrasena.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Contrasena.Size = New System.Drawing.Size(172, 20)
        Me.Contrasena.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(457, 66)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(34, 20)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(133, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Nombre de la base master:"
        '
        'dbMaster
        '
        Me.dbMaster.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dbMaster.Location = New System.Drawing.Point(151, 117)
        Me.dbMaster.Name = "dbMaster"
        Me.dbMaster.Size = New System.Drawing.Size(172, 20)
        Me.dbMaster.TabIndex = 4
        Me.dbMaster.Text = "Master"
        '
        'btnSalir
        '
        Me.btnSalir.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSalir.Location = New System.Drawing.Point(225, 174)
        Me.btnSalir.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(83, 22)
        Me.btnSalir.TabIndex = 34
        Me.btnSalir.Text = "Salir"
        Me.btnSalir.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 250)
        Me.Controls.Add(Me.btnSalir)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.cboInstancias)
        Me.Controls.Add(Me.Contrasena)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Usuario)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dbMaster)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBase)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCrearBase)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Crear base de datos de SQL Server con VB"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCrearBase As System.Windows.Forms.Button
    Friend WithEvents txtBase As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboInstancias As System.Windows.Forms.ComboBox
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Usuario As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Contrasena As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dbMaster As System.Windows.Forms.TextBox
    Friend WithEvents btnSalir As System.Windows.Forms.Button

End Class
