Imports NPOI.HPSF
Imports NPOI.POIFS.FileSystem

Partial Module main

#Region " Start "

    Public Sub Main()
        Application.Run(New fDirSel)
    End Sub

#End Region

#Region " Custom properties "

    ''' <summary>
    ''' Reads the custom properties of the file at filePath into the row, or writes the row's
    ''' values into them. Each column of the frame is named after its property (CPTag). The
    ''' properties are the user-defined section of the file's DocumentSummaryInformation.
    ''' </summary>
    Public Sub rwCustomProperties(ByVal filePath As String, ByVal dr As DataRow, ByVal mode As RW_mode)
        If mode = RW_mode.read Then
            dr(FILENAME_WITH_PATH) = filePath
            dr(FILENAME) = IO.Path.GetFileName(filePath)
        End If
        Try
            Dim fs As POIFSFileSystem
            Using fStream As IO.Stream = IO.File.OpenRead(filePath)
                fs = New POIFSFileSystem(fStream)
            End Using

            Dim dsi As DocumentSummaryInformation
            If fs.Root.HasEntry(DocumentSummaryInformation.DEFAULT_STREAM_NAME) Then
                dsi = CType(PropertySetFactory.Create(fs.Root, DocumentSummaryInformation.DEFAULT_STREAM_NAME), DocumentSummaryInformation)
            Else
                dsi = PropertySetFactory.CreateDocumentSummaryInformation()
            End If
            Dim custProps As CustomProperties = dsi.CustomProperties
            If custProps Is Nothing Then custProps = New CustomProperties

            For Each dc As DataColumn In dr.Table.Columns
                Select Case dc.ColumnName
                    Case FILENAME_WITH_PATH, FILENAME, SER_NUM
                    Case Else
                        If mode = RW_mode.read Then
                            ' A property the file does not have leaves the cell empty.
                            dr(dc) = IIf(custProps(dc.ColumnName) Is Nothing, DBNull.Value, CStr(custProps(dc.ColumnName)))
                        ElseIf IsDBNull(dr(dc)) Then
                            custProps.Remove(dc.ColumnName)
                        Else
                            custProps.Put(dc.ColumnName, CStr(dr(dc)))
                        End If
                End Select
                ' The widest value read becomes the column's maxWidthString.
                If mode = RW_mode.read And dc.ColumnName <> SER_NUM Then
                    If Len(dr(dc).ToString) > Len(CStr(dc.ExtendedProperties(MAX_WIDTH_STRING))) Then
                        dc.ExtendedProperties(MAX_WIDTH_STRING) = dr(dc).ToString
                    End If
                End If
            Next

            If mode = RW_mode.write Then
                dsi.CustomProperties = custProps
                dsi.Write(fs.Root, DocumentSummaryInformation.DEFAULT_STREAM_NAME)
                Using fStream As IO.Stream = IO.File.Create(filePath)
                    fs.WriteFileSystem(fStream)
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

#End Region

End Module
