Imports LanroLio
Namespace swEvents
Partial Public Class swEventHandler

    ' The handler is kept, so that the same delegate is removed as was added.
    Private destroyHandler As DestroyNotifyEventHandler

    ''' <summary>
    ''' Keeps the row's path and connects the document's DestroyNotify, so that closing the
    ''' document in the CAD program releases the row.
    ''' </summary>
    Public Sub attachEventHandlers(ByVal dirPath As String)
        dirPathKey = dirPath
        If TypeOf swModelDoc Is PartDoc Then
            destroyHandler = AddressOf partDestroyNotify
            swPartDoc = CType(swModelDoc, PartDoc)
            AddHandler swPartDoc.DestroyNotify, destroyHandler
        ElseIf TypeOf swModelDoc Is AssemblyDoc Then
            destroyHandler = AddressOf assyDestroyNotify
            swAssyDoc = CType(swModelDoc, AssemblyDoc)
            AddHandler swAssyDoc.DestroyNotify, destroyHandler
        End If
    End Sub

    ''' <summary>
    ''' Disconnects the document's events, and the row of dirPathKey is no longer read-only.
    ''' </summary>
    Public Sub detachEventHandlers()
        If swPartDoc IsNot Nothing Then RemoveHandler swPartDoc.DestroyNotify, destroyHandler
        If swAssyDoc IsNot Nothing Then RemoveHandler swAssyDoc.DestroyNotify, destroyHandler
        swPartDoc = Nothing
        swAssyDoc = Nothing
        main.dgRowsReadOnly.Remove(dirPathKey)
    End Sub

End Class
End Namespace
