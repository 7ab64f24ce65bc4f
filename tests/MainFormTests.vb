Imports System.Text.Json
Imports LetHimCook

' Cada prueba abre MainForm como lo abre el programa y lo usa como un usuario: escribe en sus
' campos, pulsa sus botones con PerformClick y contesta los mensajes que muestra.
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' The folder MainForm keeps its recipes in. The constructor refuses to run unless it resolves
    ''' inside the temp directory, and it deletes the folder so every test starts with no folder and
    ''' no recipes.
    ''' </summary>
    Private ReadOnly carpeta As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RecetarioApp")
    ''' <summary>
    ''' Tests write this file before opening the form to seed recipes. Guardadas reads it back to
    ''' check what the form persisted.
    ''' </summary>
    Private ReadOnly rutaJson As String = Path.Combine(carpeta, "recetas.json")
    ''' <summary>
    ''' Holds the form opened by the most recent Abrir call. Each call replaces it, and Dispose only
    ''' releases the one still held here.
    ''' </summary>
    Private formulario As MainForm

    ''' <summary>
    ''' xunit builds a new instance for each test, so this check and cleanup run before every test,
    ''' not once per class.
    ''' </summary>
    Public Sub New()
        ' Las recetas del usuario real no se tocan: el comando del README pone HOME en una carpeta temporal.
        If Not carpeta.StartsWith(Path.GetTempPath()) Then
            Throw New InvalidOperationException("Ejecuta las pruebas con HOME en una carpeta temporal (ver README).")
        End If
        ' The delete is recursive so it also removes recetas.html and any subfolder.
        ' AlAbrirCreaLaCarpeta relies on the folder being absent to prove that MainForm creates
        ' it.
        If Directory.Exists(carpeta) Then Directory.Delete(carpeta, True)
    End Sub

    ''' <summary>
    ''' Forms that a test replaced itself, as the first test does, are not released here.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If formulario IsNot Nothing Then formulario.Dispose()
    End Sub

    ''' <summary>
    ''' The recipes are written before New MainForm because the form reads the file when it loads.
    ''' With no recipes nothing is written, so the form starts with no folder at all.
    ''' </summary>
    Private Sub Abrir(ParamArray recetas As Receta())
        If recetas.Length > 0 Then
            Directory.CreateDirectory(carpeta)
            File.WriteAllText(rutaJson, JsonSerializer.Serialize(recetas.ToList()))
        End If
        formulario = New MainForm()
        formulario.Show()
    End Sub

    ''' <summary>
    ''' Find searches nested containers too. Single throws if no control or more than one control
    ''' has the name, so a renamed control fails the test here rather than in an assertion.
    ''' </summary>
    Private Function Campo(Of T As Control)(nombre As String) As T
        Return CType(formulario.Controls.Find(nombre, True).Single(), T)
    End Function

    ''' <summary>
    ''' PerformClick runs the same Click handler a user's click would.
    ''' </summary>
    Private Sub Pulsar(nombre As String)
        Campo(Of Button)(nombre).PerformClick()
    End Sub

    ''' <summary>
    ''' The data comes from disk rather than from the form, so assertions check what was actually
    ''' saved. It throws if the form never wrote the file.
    ''' </summary>
    Private Function Guardadas() As List(Of Receta)
        Return JsonSerializer.Deserialize(Of List(Of Receta))(File.ReadAllText(rutaJson))
    End Function

    ''' <summary>
    ''' The fixed values tiempo 1.5, dificultad 3 and raciones 4 are what the selection, arrow and
    ''' export tests assert against.
    ''' </summary>
    Private Shared Function Nueva(nombre As String, ingrediente As String, paso As String) As Receta
        Return New Receta With {.nombre = nombre, .tiempo = 1.5D, .dificultad = 3, .raciones = 4,
            .ingredientes = New List(Of String) From {ingrediente}, .pasos = New List(Of String) From {paso}}
    End Function

    ' Pulsa el botón "respuesta" (OK, Yes, No) en el próximo mensaje que se abra y devuelve su texto,
    ' que el MessageBox de Mono guarda en msgbox_text.
    Private Function Contestar(respuesta As DialogResult, accion As Action) As String
        Dim texto As String = Nothing
        ' The handler checks every 50 ms while accion is running. The message box blocks accion
        ' until one of its buttons is pressed.
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick,
            Sub()
                ' The message is taken to be any open form other than the main one.
                Dim mensaje = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot formulario)
                ' The button captions may carry "&" mnemonics, so the "&" is stripped before
                ' comparing with the enum name; for example, DialogResult.Yes matches "&Yes".
                Dim boton = mensaje?.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = respuesta.ToString())
                ' The message may not be open yet, so this tick gives up and the next one tries
                ' again.
                If boton Is Nothing Then Return
                ' The timer stops before the click so it cannot fire on a later message.
                reloj.Stop()
                ' The text is read before the click because clicking closes the message.
                texto = CStr(mensaje.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mensaje))
                boton.PerformClick()
            End Sub
        reloj.Start()
        accion()
        reloj.Dispose()
        ' Stays Nothing if no message with that button ever opened during accion.
        Return texto
    End Function

    <Fact>
    Public Sub AlAbrirCreaLaCarpetaYListaLasRecetasGuardadas()
        Abrir()
        Assert.Equal("Libro de Recetas", formulario.Text)
        Assert.True(Directory.Exists(carpeta))
        Assert.Equal(0, Campo(Of ListBox)("lstRecetas").Items.Count)
        ' This form is disposed by hand because the next Abrir replaces formulario, and Dispose
        ' would only release the second form.
        formulario.Dispose()

        Abrir(Nueva("Tortilla", "huevos", "Batir"), Nueva("Gazpacho", "tomate", "Triturar"))
        Assert.Equal({"Tortilla", "Gazpacho"}, Campo(Of ListBox)("lstRecetas").Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ElProgramaArrancaAbriendoMainForm()
        ' El programa entero, como lo arranca el usuario: la carpeta la crea MainForm al cargarse.
        ' CodeBase, no Location: xunit copia App.exe aparte, sin System.Text.Json al lado.
        Using programa = Process.Start("mono", """" & New Uri(GetType(MainForm).Assembly.CodeBase).LocalPath & """")
            ' The loop polls every 100 ms for up to 30 seconds and stops early if the folder
            ' appears or the process ends.
            Dim limite = DateTime.Now.AddSeconds(30)
            Do Until Directory.Exists(carpeta) OrElse programa.HasExited OrElse DateTime.Now > limite
                Threading.Thread.Sleep(100)
            Loop
            Assert.True(Directory.Exists(carpeta))
            ' A false result means the process was still running after 2 seconds, so the form
            ' stayed open instead of the program exiting.
            Assert.False(programa.WaitForExit(2000))
            ' Disposing a Process only releases its handle, so the program has to be killed here.
            programa.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub AlSeleccionarMuestraLaRecetaYGuardaLaAnterior()
        Abrir(Nueva("Tortilla", "huevos", "Batir"), Nueva("Gazpacho", "tomate", "Triturar"))
        Dim lista = Campo(Of ListBox)("lstRecetas")
        ' Setting SelectedIndex is enough to fill every field; no button is pressed.
        lista.SelectedIndex = 0
        Assert.Equal("Tortilla", Campo(Of TextBox)("txtNombre").Text)
        ' The value is compared as a number so the decimal places the control shows do not matter.
        Assert.Equal(1.5D, CDec(Campo(Of NumericUpDown)("txtTiempo").Text))
        Assert.Equal("3", Campo(Of NumericUpDown)("txtDificultad").Text)
        Assert.Equal("4", Campo(Of NumericUpDown)("txtRaciones").Text)
        Assert.Equal({"huevos"}, Campo(Of ListBox)("lstIngredientes").Items.Cast(Of String)())
        Assert.Equal({"Batir"}, Campo(Of ListBox)("lstPasos").Items.Cast(Of String)())

        ' These edits are made only in the fields. Changing the selection must save them, and both
        ' the list name and the saved step list show it.
        Campo(Of TextBox)("txtNombre").Text = "Tortilla de patatas"
        Campo(Of ListBox)("lstPasos").Items.Add("Freír")
        lista.SelectedIndex = 1
        Assert.Equal("Gazpacho", Campo(Of TextBox)("txtNombre").Text)
        Assert.Equal({"Tortilla de patatas", "Gazpacho"}, lista.Items.Cast(Of String)())
        Assert.Equal({"tomate"}, Campo(Of ListBox)("lstIngredientes").Items.Cast(Of String)())
        Dim primera = Guardadas()(0)
        Assert.Equal("Tortilla de patatas", primera.nombre)
        Assert.Equal({"Batir", "Freír"}, primera.pasos)
    End Sub

    <Fact>
    Public Sub LasFlechasCuentanDesdeLaRecetaSeleccionadaYAnadirLasDejaACero()
        Abrir(Nueva("Tortilla", "huevos", "Batir"), Nueva("Gazpacho", "tomate", "Triturar"))
        Dim lista = Campo(Of ListBox)("lstRecetas")
        lista.SelectedIndex = 0
        ' Each UpButton is expected to add 1, so 3→4 and 4→5, and the change is saved when the
        ' selection moves.
        Campo(Of NumericUpDown)("txtDificultad").UpButton()
        Campo(Of NumericUpDown)("txtRaciones").UpButton()
        lista.SelectedIndex = 1
        Dim primera = Guardadas()(0)
        Assert.Equal(4, primera.dificultad)
        Assert.Equal(5, primera.raciones)

        Campo(Of TextBox)("txtNombre").Text = "Tercera"
        Pulsar("btnAnadir")
        ' After adding a recipe, every numeric field must be back at zero, whatever the previously
        ' selected recipe held.
        For Each numero In {"txtTiempo", "txtDificultad", "txtRaciones"}
            Assert.Equal(0D, CDec(Campo(Of NumericUpDown)(numero).Text))
        Next
    End Sub

    <Theory>
    <InlineData("txtNuevoIngrediente", "btnAgregarIngrediente", "btnEliminarIngrediente", "lstIngredientes", "ingredientes")>
    <InlineData("txtNuevoPaso", "btnAgregarPaso", "btnEliminarPaso", "lstPasos", "pasos")>
    Public Sub AnadeElementosRecortadosIgnoraLosVaciosYEliminaElSeleccionado(texto As String, anadir As String, eliminar As String, lista As String, propiedad As String)
        Abrir(New Receta With {.nombre = "Tortilla", .ingredientes = New List(Of String), .pasos = New List(Of String)})
        Campo(Of ListBox)("lstRecetas").SelectedIndex = 0
        ' The property is looked up by name so one lambda serves both data rows: ingredientes and
        ' pasos.
        Dim guardados = Function() GetType(Receta).GetProperty(propiedad).GetValue(Guardadas()(0))
        Dim nuevo = Campo(Of TextBox)(texto)
        Dim elementos = Campo(Of ListBox)(lista)
        ' The surrounding spaces must be trimmed, and the all-blank text on the next add must be
        ' ignored. That gives two items, not three.
        nuevo.Text = "  huevos  "
        Pulsar(anadir)
        nuevo.Text = "   "
        Pulsar(anadir)
        nuevo.Text = "patatas"
        Pulsar(anadir)
        Assert.Equal({"huevos", "patatas"}, elementos.Items.Cast(Of String)())
        ' The file already holds the items after each add, without any change of selection.
        Assert.Equal({"huevos", "patatas"}, guardados())
        Assert.Equal("", nuevo.Text)

        elementos.SelectedIndex = 0
        Pulsar(eliminar)
        Assert.Equal({"patatas"}, elementos.Items.Cast(Of String)())
        Assert.Equal({"patatas"}, guardados())
    End Sub

    <Fact>
    Public Sub AnadirRecetaPideNombreYGuardaLaNuevaSeleccionadaConLosCamposLimpios()
        Abrir()
        ' With an empty name the form warns and writes no file.
        Dim aviso = Contestar(DialogResult.OK, Sub() Pulsar("btnAnadir"))
        Assert.Equal("Debes indicar un nombre para la receta.", aviso)
        Assert.False(File.Exists(rutaJson))

        Campo(Of TextBox)("txtNombre").Text = "Tortilla"
        Campo(Of NumericUpDown)("txtTiempo").Value = 1.5D
        Campo(Of NumericUpDown)("txtDificultad").Value = 3
        Campo(Of NumericUpDown)("txtRaciones").Value = 4
        Campo(Of TextBox)("txtNuevoIngrediente").Text = "huevos"
        Pulsar("btnAgregarIngrediente")
        Campo(Of TextBox)("txtNuevoPaso").Text = "Batir"
        Pulsar("btnAgregarPaso")
        ' Everything entered above goes into the new recipe. The form then selects it and clears
        ' the editing fields.
        Pulsar("btnAnadir")

        Dim guardada = Guardadas().Single()
        Assert.Equal("Tortilla", guardada.nombre)
        Assert.Equal(1.5D, guardada.tiempo)
        Assert.Equal(3, guardada.dificultad)
        Assert.Equal(4, guardada.raciones)
        Assert.Equal({"huevos"}, guardada.ingredientes)
        Assert.Equal({"Batir"}, guardada.pasos)
        Dim lista = Campo(Of ListBox)("lstRecetas")
        Assert.Equal({"Tortilla"}, lista.Items.Cast(Of String)())
        Assert.Equal(0, lista.SelectedIndex)
        Assert.Equal("", Campo(Of TextBox)("txtNombre").Text)
        Assert.Equal(0D, Campo(Of NumericUpDown)("txtTiempo").Value)
        Assert.Equal(0, Campo(Of ListBox)("lstIngredientes").Items.Count)
        Assert.Equal(0, Campo(Of ListBox)("lstPasos").Items.Count)
    End Sub

    <Fact>
    Public Sub AnadirDosRecetasSeguidasNoPisaNingunaAlSeleccionarLaPrimera()
        Abrir()
        Campo(Of TextBox)("txtNombre").Text = "Tortilla"
        Campo(Of TextBox)("txtNuevoIngrediente").Text = "huevos"
        Pulsar("btnAgregarIngrediente")
        Pulsar("btnAnadir")
        Campo(Of TextBox)("txtNombre").Text = "Gazpacho"
        Campo(Of TextBox)("txtNuevoPaso").Text = "Triturar"
        Pulsar("btnAgregarPaso")
        Pulsar("btnAnadir")
        ' Selecting the first recipe after two adds must not copy one recipe's fields onto the
        ' other. Each keeps only its own ingredient or step.
        Campo(Of ListBox)("lstRecetas").SelectedIndex = 0

        Dim guardadas = Me.Guardadas()
        Assert.Equal({"Tortilla", "Gazpacho"}, guardadas.Select(Function(r) r.nombre))
        Assert.Equal({"huevos"}, guardadas(0).ingredientes)
        Assert.Empty(guardadas(0).pasos)
        Assert.Empty(guardadas(1).ingredientes)
        Assert.Equal({"Triturar"}, guardadas(1).pasos)
    End Sub

    <Fact>
    Public Sub EliminarRecetaAvisaSinSeleccionYBorraSoloSiSeConfirma()
        Abrir(Nueva("Tortilla", "huevos", "Batir"), Nueva("Gazpacho", "tomate", "Triturar"))
        ' With nothing selected the form warns, and the text is checked exactly as the form writes
        ' it.
        Assert.Equal("Niguna Receta seleccionada!", Contestar(DialogResult.OK, Sub() Pulsar("btnEliminarReceta")))

        Dim lista = Campo(Of ListBox)("lstRecetas")
        lista.SelectedIndex = 1
        ' Answering No leaves both recipes in the file.
        Assert.Equal("¿Seguro que quieres eliminar la receta 'Gazpacho'?", Contestar(DialogResult.No, Sub() Pulsar("btnEliminarReceta")))
        Assert.Equal(2, Guardadas().Count)

        Contestar(DialogResult.Yes, Sub() Pulsar("btnEliminarReceta"))
        Assert.Equal({"Tortilla"}, Guardadas().Select(Function(r) r.nombre))
        Assert.Equal({"Tortilla"}, lista.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ExportarEscribeTodasLasRecetasEnHtml()
        Abrir(Nueva("Tortilla", "huevos", "Batir"), Nueva("Gazpacho", "tomate", "Triturar"))
        Assert.Equal("¡HTML EXPORTADO!", Contestar(DialogResult.OK, Sub() Pulsar("btnExportar")))

        Dim html = File.ReadAllText(Path.Combine(carpeta, "recetas.html"))
        ' 1.5D & " horas" builds the expected text with the current culture's formatting of 1.5.
        For Each parte In {"<div class='titulo'>Tortilla</div>", 1.5D & " horas", "3/10", "<strong>Raciones:</strong> 4",
                           "<li>huevos</li>", "<li>Batir</li>", "<div class='titulo'>Gazpacho</div>", "<li>tomate</li>", "<li>Triturar</li>"}
            Assert.Contains(parte, html)
        Next
    End Sub

    <Fact>
    Public Sub GuardarEnUnaRutaImposibleAvisaSinLanzar()
        Abrir()
        Dim ruta = Path.Combine(carpeta, "no-existe", "recetas.json")
        ' GuardarRecetas is called directly with a path whose folder does not exist. The failure
        ' must surface as a message, which Contestar closes, rather than as an exception out of
        ' the call.
        Dim aviso = Contestar(DialogResult.OK, Sub() formulario.GuardarRecetas(ruta, New List(Of Receta)))
        Assert.StartsWith("Error al guardar las recetas: ", aviso)
    End Sub
End Class
