Namespace LetHimCook
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        lstRecetas = New ListBox()
        txtNombre = New TextBox()
        lstIngredientes = New ListBox()
        lstPasos = New ListBox()
        btnAnadir = New Button()
        lblNombre = New Label()
        lblTiempo = New Label()
        lblDificultad = New Label()
        lblIngredientes = New Label()
        lblPasos = New Label()
        btnAgregarIngrediente = New Button()
        btnEliminarIngrediente = New Button()
        btnAgregarPaso = New Button()
        btnEliminarPaso = New Button()
        txtNuevoIngrediente = New TextBox()
        lblNuevoIngrediente = New Label()
        lblNuevoPaso = New Label()
        txtNuevoPaso = New TextBox()
        grpIngredientes = New GroupBox()
        grpPasos = New GroupBox()
        txtTiempo = New NumericUpDown()
        txtDificultad = New NumericUpDown()
        horas = New Label()
        btnEliminarReceta = New Button()
        lblRaciones = New Label()
        txtRaciones = New NumericUpDown()
        btnExportar = New Button()
        grpIngredientes.SuspendLayout()
        grpPasos.SuspendLayout()
        CType(txtTiempo, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtDificultad, ComponentModel.ISupportInitialize).BeginInit()
        CType(txtRaciones, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' lstRecetas
        ' 
        lstRecetas.BackColor = Color.White
        lstRecetas.BorderStyle = BorderStyle.FixedSingle
        lstRecetas.FormattingEnabled = True
        lstRecetas.ItemHeight = 17
        lstRecetas.Location = New Point(10, 10)
        lstRecetas.Name = "lstRecetas"
        lstRecetas.Size = New Size(220, 410)
        lstRecetas.TabIndex = 0
        ' 
        ' txtNombre
        ' 
        txtNombre.Location = New Point(270, 30)
        txtNombre.Name = "txtNombre"
        txtNombre.Size = New Size(150, 25)
        txtNombre.TabIndex = 1
        ' 
        ' lstIngredientes
        ' 
        lstIngredientes.ItemHeight = 17
        lstIngredientes.Location = New Point(10, 20)
        lstIngredientes.Name = "lstIngredientes"
        lstIngredientes.Size = New Size(517, 123)
        lstIngredientes.TabIndex = 0
        ' 
        ' lstPasos
        ' 
        lstPasos.ItemHeight = 17
        lstPasos.Location = New Point(10, 20)
        lstPasos.Name = "lstPasos"
        lstPasos.Size = New Size(517, 140)
        lstPasos.TabIndex = 0
        ' 
        ' btnAnadir
        ' 
        btnAnadir.BackColor = Color.MediumSlateBlue
        btnAnadir.FlatStyle = FlatStyle.Flat
        btnAnadir.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnAnadir.ForeColor = Color.White
        btnAnadir.Location = New Point(12, 436)
        btnAnadir.Name = "btnAnadir"
        btnAnadir.Size = New Size(132, 32)
        btnAnadir.TabIndex = 10
        btnAnadir.Text = "Añadir nueva receta"
        btnAnadir.UseVisualStyleBackColor = False
        ' 
        ' lblNombre
        ' 
        lblNombre.AutoSize = True
        lblNombre.Location = New Point(270, 10)
        lblNombre.Name = "lblNombre"
        lblNombre.Size = New Size(59, 19)
        lblNombre.TabIndex = 4
        lblNombre.Text = "Nombre"
        ' 
        ' lblTiempo
        ' 
        lblTiempo.AutoSize = True
        lblTiempo.Location = New Point(466, 10)
        lblTiempo.Name = "lblTiempo"
        lblTiempo.Size = New Size(54, 19)
        lblTiempo.TabIndex = 5
        lblTiempo.Text = "Tiempo"
        ' 
        ' lblDificultad
        ' 
        lblDificultad.AutoSize = True
        lblDificultad.Location = New Point(596, 10)
        lblDificultad.Name = "lblDificultad"
        lblDificultad.Size = New Size(66, 19)
        lblDificultad.TabIndex = 6
        lblDificultad.Text = "Dificultad"
        ' 
        ' lblIngredientes
        ' 
        lblIngredientes.Location = New Point(0, 0)
        lblIngredientes.Name = "lblIngredientes"
        lblIngredientes.Size = New Size(100, 23)
        lblIngredientes.TabIndex = 0
        ' 
        ' lblPasos
        ' 
        lblPasos.Location = New Point(0, 0)
        lblPasos.Name = "lblPasos"
        lblPasos.Size = New Size(100, 23)
        lblPasos.TabIndex = 0
        ' 
        ' btnAgregarIngrediente
        ' 
        btnAgregarIngrediente.BackColor = Color.MediumSlateBlue
        btnAgregarIngrediente.FlatStyle = FlatStyle.Flat
        btnAgregarIngrediente.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnAgregarIngrediente.ForeColor = Color.White
        btnAgregarIngrediente.Location = New Point(533, 75)
        btnAgregarIngrediente.Name = "btnAgregarIngrediente"
        btnAgregarIngrediente.Size = New Size(71, 34)
        btnAgregarIngrediente.TabIndex = 3
        btnAgregarIngrediente.Text = "Añadir"
        btnAgregarIngrediente.UseVisualStyleBackColor = False
        ' 
        ' btnEliminarIngrediente
        ' 
        btnEliminarIngrediente.BackColor = Color.MediumSlateBlue
        btnEliminarIngrediente.FlatStyle = FlatStyle.Flat
        btnEliminarIngrediente.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnEliminarIngrediente.ForeColor = Color.White
        btnEliminarIngrediente.Location = New Point(610, 75)
        btnEliminarIngrediente.Name = "btnEliminarIngrediente"
        btnEliminarIngrediente.Size = New Size(80, 34)
        btnEliminarIngrediente.TabIndex = 4
        btnEliminarIngrediente.Text = "Eliminar"
        btnEliminarIngrediente.UseVisualStyleBackColor = False
        ' 
        ' btnAgregarPaso
        ' 
        btnAgregarPaso.BackColor = Color.MediumSlateBlue
        btnAgregarPaso.FlatStyle = FlatStyle.Flat
        btnAgregarPaso.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnAgregarPaso.ForeColor = Color.White
        btnAgregarPaso.Location = New Point(533, 82)
        btnAgregarPaso.Name = "btnAgregarPaso"
        btnAgregarPaso.Size = New Size(71, 35)
        btnAgregarPaso.TabIndex = 3
        btnAgregarPaso.Text = "Añadir"
        btnAgregarPaso.UseVisualStyleBackColor = False
        ' 
        ' btnEliminarPaso
        ' 
        btnEliminarPaso.BackColor = Color.MediumSlateBlue
        btnEliminarPaso.FlatStyle = FlatStyle.Flat
        btnEliminarPaso.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnEliminarPaso.ForeColor = Color.White
        btnEliminarPaso.Location = New Point(610, 82)
        btnEliminarPaso.Name = "btnEliminarPaso"
        btnEliminarPaso.Size = New Size(80, 35)
        btnEliminarPaso.TabIndex = 4
        btnEliminarPaso.Text = "Eliminar"
        btnEliminarPaso.UseVisualStyleBackColor = False
        ' 
        ' txtNuevoIngrediente
        ' 
        txtNuevoIngrediente.Location = New Point(533, 45)
        txtNuevoIngrediente.Name = "txtNuevoIngrediente"
        txtNuevoIngrediente.Size = New Size(344, 25)
        txtNuevoIngrediente.TabIndex = 1
        ' 
        ' lblNuevoIngrediente
        ' 
        lblNuevoIngrediente.AutoSize = True
        lblNuevoIngrediente.Location = New Point(533, 25)
        lblNuevoIngrediente.Name = "lblNuevoIngrediente"
        lblNuevoIngrediente.Size = New Size(122, 19)
        lblNuevoIngrediente.TabIndex = 2
        lblNuevoIngrediente.Text = "Nuevo ingrediente"
        ' 
        ' lblNuevoPaso
        ' 
        lblNuevoPaso.AutoSize = True
        lblNuevoPaso.Location = New Point(533, 32)
        lblNuevoPaso.Name = "lblNuevoPaso"
        lblNuevoPaso.Size = New Size(82, 19)
        lblNuevoPaso.TabIndex = 2
        lblNuevoPaso.Text = "Nuevo paso"
        ' 
        ' txtNuevoPaso
        ' 
        txtNuevoPaso.Location = New Point(533, 52)
        txtNuevoPaso.Name = "txtNuevoPaso"
        txtNuevoPaso.Size = New Size(354, 25)
        txtNuevoPaso.TabIndex = 1
        ' 
        ' grpIngredientes
        ' 
        grpIngredientes.Controls.Add(lstIngredientes)
        grpIngredientes.Controls.Add(txtNuevoIngrediente)
        grpIngredientes.Controls.Add(lblNuevoIngrediente)
        grpIngredientes.Controls.Add(btnAgregarIngrediente)
        grpIngredientes.Controls.Add(btnEliminarIngrediente)
        grpIngredientes.ForeColor = Color.MediumSlateBlue
        grpIngredientes.Location = New Point(260, 70)
        grpIngredientes.Name = "grpIngredientes"
        grpIngredientes.Size = New Size(911, 149)
        grpIngredientes.TabIndex = 7
        grpIngredientes.TabStop = False
        grpIngredientes.Text = "Ingredientes"
        ' 
        ' grpPasos
        ' 
        grpPasos.Controls.Add(lstPasos)
        grpPasos.Controls.Add(txtNuevoPaso)
        grpPasos.Controls.Add(lblNuevoPaso)
        grpPasos.Controls.Add(btnAgregarPaso)
        grpPasos.Controls.Add(btnEliminarPaso)
        grpPasos.ForeColor = Color.MediumSlateBlue
        grpPasos.Location = New Point(260, 225)
        grpPasos.Name = "grpPasos"
        grpPasos.Size = New Size(911, 162)
        grpPasos.TabIndex = 8
        grpPasos.TabStop = False
        grpPasos.Text = "Pasos"
        ' 
        ' txtTiempo
        ' 
        txtTiempo.DecimalPlaces = 1
        txtTiempo.Location = New Point(469, 31)
        txtTiempo.Name = "txtTiempo"
        txtTiempo.Size = New Size(43, 25)
        txtTiempo.TabIndex = 11
        ' 
        ' txtDificultad
        ' 
        txtDificultad.Location = New Point(599, 30)
        txtDificultad.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        txtDificultad.Name = "txtDificultad"
        txtDificultad.Size = New Size(37, 25)
        txtDificultad.TabIndex = 12
        ' 
        ' horas
        ' 
        horas.AutoSize = True
        horas.Location = New Point(519, 36)
        horas.Name = "horas"
        horas.Size = New Size(43, 19)
        horas.TabIndex = 13
        horas.Text = "horas"
        ' 
        ' btnEliminarReceta
        ' 
        btnEliminarReceta.Location = New Point(155, 436)
        btnEliminarReceta.Name = "btnEliminarReceta"
        btnEliminarReceta.Size = New Size(75, 32)
        btnEliminarReceta.TabIndex = 14
        btnEliminarReceta.Text = "Eliminar"
        btnEliminarReceta.UseVisualStyleBackColor = True
        ' 
        ' lblRaciones
        ' 
        lblRaciones.AutoSize = True
        lblRaciones.Location = New Point(692, 9)
        lblRaciones.Name = "lblRaciones"
        lblRaciones.Size = New Size(62, 19)
        lblRaciones.TabIndex = 15
        lblRaciones.Text = "Raciones"
        ' 
        ' txtRaciones
        ' 
        txtRaciones.Location = New Point(695, 29)
        txtRaciones.Name = "txtRaciones"
        txtRaciones.Size = New Size(52, 25)
        txtRaciones.TabIndex = 16
        ' 
        ' btnExportar
        ' 
        btnExportar.BackColor = Color.MediumSlateBlue
        btnExportar.FlatStyle = FlatStyle.Flat
        btnExportar.Font = New Font("Segoe UI", 9.75F, FontStyle.Bold)
        btnExportar.ForeColor = Color.White
        btnExportar.Location = New Point(630, 407)
        btnExportar.Name = "btnExportar"
        btnExportar.Size = New Size(138, 41)
        btnExportar.TabIndex = 17
        btnExportar.Text = "Exportar"
        btnExportar.UseVisualStyleBackColor = False
        ' 
        ' MainForm
        ' 
        BackColor = Color.WhiteSmoke
        ClientSize = New Size(1183, 493)
        Controls.Add(btnExportar)
        Controls.Add(txtRaciones)
        Controls.Add(lblRaciones)
        Controls.Add(btnEliminarReceta)
        Controls.Add(horas)
        Controls.Add(txtDificultad)
        Controls.Add(txtTiempo)
        Controls.Add(lstRecetas)
        Controls.Add(txtNombre)
        Controls.Add(lblNombre)
        Controls.Add(lblTiempo)
        Controls.Add(lblDificultad)
        Controls.Add(grpIngredientes)
        Controls.Add(grpPasos)
        Controls.Add(btnAnadir)
        Font = New Font("Segoe UI", 9F)
        Name = "MainForm"
        Text = "Libro de Recetas"
        grpIngredientes.ResumeLayout(False)
        grpIngredientes.PerformLayout()
        grpPasos.ResumeLayout(False)
        grpPasos.PerformLayout()
        CType(txtTiempo, ComponentModel.ISupportInitialize).EndInit()
        CType(txtDificultad, ComponentModel.ISupportInitialize).EndInit()
        CType(txtRaciones, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents lstRecetas As ListBox
    Friend WithEvents txtNombre As TextBox
    Friend WithEvents lstIngredientes As ListBox
    Friend WithEvents lstPasos As ListBox
    Friend WithEvents btnAnadir As Button
    Friend WithEvents lblNombre As Label
    Friend WithEvents lblTiempo As Label
    Friend WithEvents lblDificultad As Label
    Friend WithEvents lblIngredientes As Label
    Friend WithEvents lblPasos As Label
    Friend WithEvents btnAgregarIngrediente As Button
    Friend WithEvents btnEliminarIngrediente As Button
    Friend WithEvents btnAgregarPaso As Button
    Friend WithEvents btnEliminarPaso As Button
    Friend WithEvents txtNuevoIngrediente As TextBox
    Friend WithEvents lblNuevoIngrediente As Label
    Friend WithEvents lblNuevoPaso As Label
    Friend WithEvents txtNuevoPaso As TextBox
    Friend WithEvents grpIngredientes As GroupBox
    Friend WithEvents grpPasos As GroupBox
    Friend WithEvents txtTiempo As NumericUpDown
    Friend WithEvents txtDificultad As NumericUpDown
    Friend WithEvents horas As Label
    Friend WithEvents btnEliminarReceta As Button
    Friend WithEvents lblRaciones As Label
    Friend WithEvents txtRaciones As NumericUpDown
    Friend WithEvents btnExportar As Button

End Class
End Namespace
