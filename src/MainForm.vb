' Keeps a recipe book in memory, loads it from a JSON file under the user's Documents folder,
' rewrites that file after each edit, and can export every recipe as one HTML page. The recetas
' list and the lstRecetas list box are filled in the same order, so one index addresses both.
' recetaSeleccionadaAnterior records which recipe the detail fields currently belong to. On a
' selection change the fields are first written back into that recipe, then the new one is shown
' and the whole list saved. The ingredient and step buttons edit their list boxes, copy them into
' the current recipe and save.
Imports System.IO
Imports System.Text
Imports System.Text.Json

Namespace LetHimCook
Public Class MainForm

    ''' <summary>
    ''' Replaced as a whole on load when the JSON file exists; otherwise it stays the empty list
    ''' created here.
    ''' </summary>
    Private recetas As New List(Of Receta)

    Private ReadOnly carpetaRecetario As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RecetarioApp")
    ''' <summary>
    ''' VB runs instance field initializers in declaration order, so carpetaRecetario is already set
    ''' when these two paths are built from it.
    ''' </summary>
    Private ReadOnly rutaJson As String = Path.Combine(carpetaRecetario, "recetas.json")
    Private ReadOnly rutaHtml As String = Path.Combine(carpetaRecetario, "recetas.html")
    ''' <summary>
    ''' Index into both recetas and lstRecetas of the recipe whose fields are shown; -1 means the
    ''' fields belong to no stored recipe, so nothing is written back.
    ''' </summary>
    Private recetaSeleccionadaAnterior As Integer = -1

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' CreateDirectory does nothing if the folder exists, and it ensures the later writes to
        ' rutaJson and rutaHtml have a folder to go into.
        Directory.CreateDirectory(carpetaRecetario)
        CargarRecetas()
    End Sub

    Private Sub CargarRecetas()
        If File.Exists(rutaJson) Then
            Dim json As String = File.ReadAllText(rutaJson)
            recetas = JsonSerializer.Deserialize(Of List(Of Receta))(json)
        End If

        lstRecetas.Items.Clear()
        ' Adds names in list order, which is what lets other methods use one index for both
        ' recetas and lstRecetas.
        For Each receta In recetas
            lstRecetas.Items.Add(receta.nombre)
        Next
    End Sub

    Private Sub lstRecetas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRecetas.SelectedIndexChanged
        ' 1. Guardar cambios en la receta seleccionada anteriormente
        If recetaSeleccionadaAnterior >= 0 AndAlso recetaSeleccionadaAnterior < recetas.Count Then
            ' The bounds check skips the write-back when no recipe was shown or the stored index
            ' no longer exists.
            Dim recetaAnterior = recetas(recetaSeleccionadaAnterior)
            recetaAnterior.nombre = txtNombre.Text
            ' The list shows the new name too, so deleting by name still finds this recipe.
            lstRecetas.Items(recetaSeleccionadaAnterior) = txtNombre.Text
            recetaAnterior.tiempo = txtTiempo.Text
            recetaAnterior.dificultad = txtDificultad.Text
            recetaAnterior.raciones = txtRaciones.Text

            ' Sincronizar ingredientes desde el ListBox
            recetaAnterior.ingredientes = lstIngredientes.Items.Cast(Of String).ToList()

            ' Sincronizar pasos desde el ListBox
            recetaAnterior.pasos = lstPasos.Items.Cast(Of String).ToList()
        End If

        ' 2. Mostrar detalle de la nueva receta seleccionada
        Dim indice = lstRecetas.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected; then the fields keep their content, the
        ' stored index is unchanged and nothing is saved.
        If indice >= 0 AndAlso indice < recetas.Count Then
            Dim receta = recetas(indice)
            txtNombre.Text = receta.nombre
            txtTiempo.Value = receta.tiempo
            txtDificultad.Value = receta.dificultad
            txtRaciones.Value = receta.raciones

            lstIngredientes.Items.Clear()
            For Each ing In receta.ingredientes
                lstIngredientes.Items.Add(ing)
            Next

            lstPasos.Items.Clear()
            For Each paso In receta.pasos
                lstPasos.Items.Add(paso)
            Next

            ' Actualizar el índice de receta seleccionada actual
            recetaSeleccionadaAnterior = indice
            ' Saving here persists the write-back above.
            GuardarRecetas(rutaJson, recetas)
        End If
    End Sub

    Private Sub btnAgregarIngrediente_Click(sender As Object, e As EventArgs) Handles btnAgregarIngrediente.Click
        Dim nuevo = txtNuevoIngrediente.Text.Trim()
        ' Blank or whitespace-only input adds nothing, but the sync and save below still run.
        If nuevo <> "" Then
            lstIngredientes.Items.Add(nuevo)
            txtNuevoIngrediente.Clear()
        End If
        ' The list box is copied into the recipe whose fields are shown, so this save writes the edit.
        If recetaSeleccionadaAnterior >= 0 Then recetas(recetaSeleccionadaAnterior).ingredientes = lstIngredientes.Items.Cast(Of String).ToList()
        GuardarRecetas(rutaJson, recetas)
    End Sub

    Private Sub btnEliminarIngrediente_Click(sender As Object, e As EventArgs) Handles btnEliminarIngrediente.Click
        ' With no ingredient selected nothing is removed, yet the list is still copied into the
        ' recipe and saved.
        If lstIngredientes.SelectedIndex >= 0 Then
            lstIngredientes.Items.RemoveAt(lstIngredientes.SelectedIndex)
        End If
        If recetaSeleccionadaAnterior >= 0 Then recetas(recetaSeleccionadaAnterior).ingredientes = lstIngredientes.Items.Cast(Of String).ToList()
        GuardarRecetas(rutaJson, recetas)
    End Sub

    Private Sub btnAgregarPaso_Click(sender As Object, e As EventArgs) Handles btnAgregarPaso.Click
        Dim nuevo = txtNuevoPaso.Text.Trim()
        If nuevo <> "" Then
            lstPasos.Items.Add(nuevo)
            txtNuevoPaso.Clear()
        End If
        If recetaSeleccionadaAnterior >= 0 Then recetas(recetaSeleccionadaAnterior).pasos = lstPasos.Items.Cast(Of String).ToList()
        GuardarRecetas(rutaJson, recetas)
    End Sub

    Private Sub btnEliminarPaso_Click(sender As Object, e As EventArgs) Handles btnEliminarPaso.Click
        If lstPasos.SelectedIndex >= 0 Then
            lstPasos.Items.RemoveAt(lstPasos.SelectedIndex)
        End If
        If recetaSeleccionadaAnterior >= 0 Then recetas(recetaSeleccionadaAnterior).pasos = lstPasos.Items.Cast(Of String).ToList()
        GuardarRecetas(rutaJson, recetas)
    End Sub

    Private Sub btnAnadir_Click(sender As Object, e As EventArgs) Handles btnAnadir.Click
        ' Only the name is required; empty ingredient and step lists are accepted.
        If String.IsNullOrWhiteSpace(txtNombre.Text) Then
            MsgBox("Debes indicar un nombre para la receta.")
            Return
        End If

        ' Convertimos ingredientes desde el ListBox
        Dim listaIngredientes As New List(Of String)
        ' CStr turns each list box item back into a string; the handlers above only ever add
        ' trimmed strings.
        For Each ing In lstIngredientes.Items
            listaIngredientes.Add(CStr(ing))
        Next

        ' Y pasos
        Dim listaPasos As New List(Of String)
        For Each paso In lstPasos.Items
            listaPasos.Add(CStr(paso))
        Next

        ' Creamos la receta con la lista de strings
        Dim nuevaReceta As New Receta With {
        .nombre = txtNombre.Text,
        .tiempo = txtTiempo.Text,
        .dificultad = txtDificultad.Text,
        .raciones = txtRaciones.Text,
        .ingredientes = listaIngredientes,
        .pasos = listaPasos
    }

        ' Appended at the end, so after CargarRecetas its row is Count - 1; with three recipes
        ' stored, it lands at index 3.
        recetas.Add(nuevaReceta)
        ' The fields belong to the new recipe, so the stored index is reset as when deleting. The
        ' selection change below must not write them into the recipe selected before.
        recetaSeleccionadaAnterior = -1
        GuardarRecetas(rutaJson, recetas)
        CargarRecetas()
        ' Setting SelectedIndex raises SelectedIndexChanged, which, with the index at -1, writes
        ' nothing back, shows the new recipe, stores its index and saves again.
        lstRecetas.SelectedIndex = lstRecetas.Items.Count - 1

        ' Limpiamos campos
        txtNombre.Clear()
        ' Runs after that selection change, so the form ends with empty fields while the new
        ' recipe stays selected in the list.
        txtTiempo.Value = 0
        txtDificultad.Value = 0
        txtRaciones.Value = 0
        lstIngredientes.Items.Clear()
        lstPasos.Items.Clear()
        ' The cleared fields belong to no recipe, so the next selection change writes nothing back.
        recetaSeleccionadaAnterior = -1
    End Sub

    Private Sub btnEliminarReceta_Click(sender As Object, e As EventArgs) Handles btnEliminarReceta.Click
        If lstRecetas.SelectedItems.Count = 0 Then
            MsgBox("Niguna Receta seleccionada!")
            Return
        End If

        ' SelectedItem is the name text shown in the list box, which the write-back on selection
        ' change keeps equal to the recipe's name.
        Dim nombreRecetaSeleccionada As String = lstRecetas.SelectedItem.ToString()
        ' The lookup by name finds the recipe to confirm. The one removed is the selected index,
        ' so with duplicate names the selected recipe goes, not the first.
        Dim recetaAEliminar = recetas.FirstOrDefault(Function(r) r.nombre = nombreRecetaSeleccionada)

        If recetaAEliminar IsNot Nothing Then
            Dim resultado = MessageBox.Show($"¿Seguro que quieres eliminar la receta '{recetaAEliminar.nombre}'?", "Confirmar", MessageBoxButtons.YesNo)

            If resultado = DialogResult.Yes Then
                ' Both lists share order, so the list box index removes the matching recipe;
                ' deleting index 1 of three shifts the old index 2 down to 1, which is why the
                ' stored index is reset next.
                recetas.RemoveAt(lstRecetas.SelectedIndex)
                recetaSeleccionadaAnterior = -1
                GuardarRecetas(rutaJson, recetas)
                CargarRecetas()
            End If
        Else
            ' Reached only when no stored recipe has the name shown in the list box.
            MsgBox("No se encontró la receta seleccionada en la lista interna.")
        End If
    End Sub

    ''' <summary>
    ''' Serializes the whole list and overwrites the file on each call; a failure only shows a
    ''' message and is not rethrown, so callers carry on as if the save succeeded.
    ''' </summary>
    Public Sub GuardarRecetas(rutaArchivo As String, recetas As List(Of Receta))
        Try
            ' WriteIndented puts each property on its own line, so the JSON file stays readable by
            ' hand.
            Dim opciones As New JsonSerializerOptions With {.WriteIndented = True}
            Dim json As String = JsonSerializer.Serialize(recetas, opciones)
            File.WriteAllText(rutaArchivo, json)
        Catch ex As Exception
            MessageBox.Show("Error al guardar las recetas: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the page from the in-memory list, not from the file, so field edits not yet written
    ''' back by a selection change are not included.
    ''' </summary>
    Private Sub ExportarAHtml()
        Dim sb As New StringBuilder()
        sb.AppendLine("<html><head><meta name='viewport' content='width=device-width, initial-scale=1'>")
        sb.AppendLine("<style>")
        sb.AppendLine("body { font-family: 'Segoe UI', sans-serif; background: #f2f2f2; color: #333; padding: 2em; }")
        sb.AppendLine(".receta { background: white; border-left: 6px solid #6c63ff; padding: 1.5em; margin-bottom: 2em; border-radius: 12px; box-shadow: 0 4px 12px rgba(0,0,0,0.1); }")
        sb.AppendLine(".titulo { font-size: 1.5em; color: #6c63ff; margin-bottom: 0.5em; }")
        sb.AppendLine(".detalle { margin-bottom: 1em; }")
        sb.AppendLine(".detalle strong { display: inline-block; width: 100px; color: #444; }")
        sb.AppendLine("ul, ol { padding-left: 1.5em; margin-top: 0.3em; }")
        sb.AppendLine("li { margin-bottom: 0.3em; }")
        sb.AppendLine("</style></head><body>")
        sb.AppendLine("<h1 style='color:#444;'>Mi Recetario</h1>")

        For Each receta In recetas
            sb.AppendLine("<div class='receta'>")
            sb.AppendLine($"<div class='titulo'>{receta.nombre}</div>")
            ' Time is labelled in hours and difficulty as a score out of ten; the stored values
            ' are concatenated as they are.
            sb.AppendLine("<div class='detalle'><strong>Tiempo:</strong> " & receta.tiempo & " horas</div>")
            sb.AppendLine("<div class='detalle'><strong>Dificultad:</strong> " & receta.dificultad & "/10</div>")
            sb.AppendLine("<div class='detalle'><strong>Raciones:</strong> " & receta.raciones & "</div>")

            sb.AppendLine("<div class='detalle'><strong>Ingredientes:</strong><ul>")
            ' Ingredients go into an unordered list, while steps below use an ordered list so the
            ' browser numbers them.
            For Each ing In receta.ingredientes
                sb.AppendLine($"<li>{ing}</li>")
            Next
            sb.AppendLine("</ul></div>")

            sb.AppendLine("<div class='detalle'><strong>Pasos:</strong><ol>")
            For Each paso In receta.pasos
                sb.AppendLine($"<li>{paso}</li>")
            Next
            sb.AppendLine("</ol></div>")

            sb.AppendLine("</div>") ' cerrar contenedor receta
        Next

        sb.AppendLine("</body></html>")

        ' Overwrites any earlier export at the same path; unlike GuardarRecetas, this method has
        ' no Try, so a write error is not caught here.
        File.WriteAllText(rutaHtml, sb.ToString())
        MsgBox("¡HTML EXPORTADO!", vbInformation)
    End Sub

    Private Sub btnExportar_Click(sender As Object, e As EventArgs) Handles btnExportar.Click
        ExportarAHtml()
    End Sub

End Class
End Namespace
