' Holds one recipe's data in plain settable properties, with no validation or behavior.
Imports System.Collections.Generic

Namespace LetHimCook

Public Class Receta

    Public Property nombre As String
    ''' <summary>
    ''' Starts as Nothing, like pasos, so assign a list before adding items.
    ''' </summary>
    Public Property ingredientes As List(Of String)
    Public Property pasos As List(Of String)
    Public Property tiempo As Decimal
    Public Property dificultad As Integer
    Public Property raciones As Integer
    Public Property imagen As String

End Class
End Namespace
