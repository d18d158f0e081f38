Imports LanroLio
Namespace swEvents
Partial Public Class swEventHandler

    Private WithEvents swPartDoc As PartDoc

    Private WithEvents swAssyDoc As AssemblyDoc

    Private dirPathKey As String
    Private swModelDoc As ModelDoc2

    ''' <summary>
    ''' Stores the model that is later passed to the grid when the document closes.
    ''' </summary>
    Public Overridable Function init(ByVal model As ModelDoc2) As Boolean
        swModelDoc = model
    End Function

    Public Function partDestroyNotify() As Integer

        ' Detach this object's document events first, then remove the grid entry stored under this
        ' document's key.
        detachEventHandlers()

        'got error...was needed to clear somethind in swModel object
        main.dgForm.dg.detachHandler(swModelDoc, dirPathKey)

    End Function

    Public Function assyDestroyNotify() As Integer

        detachEventHandlers()
        'got error...was needed to clear somethind in swModel object
        main.dgForm.dg.detachHandler(swModelDoc, dirPathKey)

    End Function


End Class
End Namespace
