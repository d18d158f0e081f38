' Stand-in for the API of the CAD program (LanroLio), a host that is not rebuilt here. It keeps
' the documents it has open and tells their handlers when one of them is closed. Its window only
' lists the open documents, and Close Document closes the one picked, as the user would in the
' CAD program; it shows and edits no model.
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms

Namespace LanroLio

    Public Delegate Sub DestroyNotifyEventHandler()

    Public Interface LanroLio
        Property Visible() As Boolean
        Function OpenDoc6(ByVal FileName As String, ByVal Type As Integer, ByVal Options As Integer, ByVal Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2
    End Interface

    Public Class LanroLioClass
        Implements LanroLio

        Public Const DOC_PART As Integer = 1
        Public Const DOC_ASSEMBLY As Integer = 2
        Public Const ERROR_FILE_NOT_FOUND As Integer = 2
        Public Const ERROR_INVALID_TYPE As Integer = 1

        ' One host holds the open documents, whichever instance opened them.
        Private Shared openDocs As New Dictionary(Of String, ModelDoc2)(StringComparer.OrdinalIgnoreCase)

        Private Shared hostWindow As Form
        Private Shared docList As ListBox

        Public Property Visible() As Boolean Implements LanroLio.Visible
            Get
                Return hostWindow IsNot Nothing AndAlso hostWindow.Visible
            End Get
            Set(ByVal value As Boolean)
                If value And hostWindow Is Nothing Then
                    ' Owned by the active window, so that a modal window does not shut it out.
                    hostWindow = New Form With {.Text = "LanroLio [stand-in]", .Owner = Form.ActiveForm, .ShowInTaskbar = False}
                    docList = New ListBox With {.Dock = DockStyle.Fill}
                    Dim closeButton As New Button With {.Text = "Close Document", .Dock = DockStyle.Bottom}
                    AddHandler closeButton.Click, Sub() If docList.SelectedItem IsNot Nothing Then CloseDoc(CStr(docList.SelectedItem))
                    hostWindow.Controls.Add(docList)
                    hostWindow.Controls.Add(closeButton)
                    listDocs()
                End If
                If hostWindow IsNot Nothing Then hostWindow.Visible = value
            End Set
        End Property

        Private Shared Sub listDocs()
            If docList IsNot Nothing Then docList.DataSource = New List(Of String)(openDocs.Keys)
        End Sub

        Public Function OpenDoc6(ByVal FileName As String, ByVal Type As Integer, ByVal Options As Integer, ByVal Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2 Implements LanroLio.OpenDoc6
            Errors = 0
            Warnings = 0
            If Not File.Exists(FileName) Then
                Errors = ERROR_FILE_NOT_FOUND
                Return Nothing
            End If
            Dim doc As ModelDoc2
            Select Case Type
                Case DOC_PART
                    doc = New PartDoc()
                Case DOC_ASSEMBLY
                    doc = New AssemblyDoc()
                Case Else
                    Errors = ERROR_INVALID_TYPE
                    Return Nothing
            End Select
            openDocs(FileName) = doc
            listDocs()
            Return doc
        End Function

        ''' <summary>
        ''' The user closes the document at FileName in the CAD program: its DestroyNotify is raised.
        ''' </summary>
        Public Sub CloseDoc(ByVal FileName As String)
            Dim doc As ModelDoc2 = Nothing
            If openDocs.TryGetValue(FileName, doc) Then
                openDocs.Remove(FileName)
                listDocs()
                doc.Destroy()
            End If
        End Sub

    End Class

    Public MustInherit Class ModelDoc2
        Friend MustOverride Sub Destroy()
    End Class

    Public Class PartDoc : Inherits ModelDoc2
        Public Event DestroyNotify As DestroyNotifyEventHandler

        Friend Overrides Sub Destroy()
            RaiseEvent DestroyNotify()
        End Sub
    End Class

    Public Class AssemblyDoc : Inherits ModelDoc2
        Public Event DestroyNotify As DestroyNotifyEventHandler

        Friend Overrides Sub Destroy()
            RaiseEvent DestroyNotify()
        End Sub
    End Class

End Namespace
