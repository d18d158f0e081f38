' Holds the shared state and helpers for building the report. Settings are read from and saved to
' the current user's registry. createDS turns one frame's custom-property definitions in xmlDOM
' into the columns of a DataSet table, and loadCP turns the paths collected by getFiles into its
' rows. loadCP needs createDS to have run, which in turn needs selFrame to name a frame in xmlDOM,
' and it needs getFiles to have filled alFiles. The path and file name columns stay read-only
' except while loadCP fills rows. dtErasedRows and dtErasedColumns hold rows and columns removed
' from the report so they can be put back.
#Region " Namespaces Imports"

Imports System.Data.OleDb
Imports System
Imports System.Xml
Imports System.Collections
Imports system.Reflection
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.Data
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

#End Region

Partial Module main

#Region " Global variables "

    Public xmlDOM As New XMLDocument  ' for set/reading custom props.
    Public oDirSel As fDirSel
    Public dgForm As gForm

    Public startDir As String
    Public isRecurse As Boolean
    ''' <summary>
    ''' Name of the frame whose custom properties createDS turns into columns; it is matched against
    ''' the frame element's name attribute.
    ''' </summary>
    Public selFrame As String ' frame
    ''' <summary>
    ''' Frame index that readReg and saveRegVal load and store; createDS works from selFrame, not
    ''' from this number.
    ''' </summary>
    Public selFrameNum As Integer
    Public maxOnStart As Boolean

    ''' <summary>
    ''' Full file paths gathered by getFiles; loadCP adds one row per entry, and the path column is
    ''' the primary key, so entries must be distinct.
    ''' </summary>
    Public alFiles As ArrayList
    Public arSelected As New ArrayList

    Public ds As DataSet
    Public dv As DataView
    Public dtErasedRows As DataTable
    ' contains rows that are delete frm the report
    ' for re add to the report (BindngContext value changed event in gfrom)
    Public dtErasedColumns As DataTable
    ' contains columns that are deleted from the report

    Public dgRowsReadOnly As New Hashtable  ' used in gfrom datagrid changes

#End Region

#Region " Enum"

    ''' <summary>
    ''' Passed to rwCustomProperties to choose reading or writing; read is -1 and write 0, the
    ''' integer values of True and False.
    ''' </summary>
    Enum RW_mode
        read = -1
        write = 0
    End Enum

#End Region

#Region " Constants "

    Public Const APP_NAME As String = "swCP3report"
    Public Const APP_VERSION As String = "1.20"
    Public Const APP_COPYRIGHT As String = "Copyright (C) 2004  Example Author"
    Public Const APP_START_DATE As String = "01-Dec-2004"
    Public Const APP_BUILD_DATE As String = "02-Jan-2005"

    Public Const XML_FILE As String = "swCP3.xml"
    Public Const swCP3_XML_NS As String = "http://www.swCP3.com/"

    Public Const APP_REG_KEY As String = "Software\\swCP3report\\Startup"

    ' swList dialog "column property" nodes
    Public Const FRAME As String = "frame"
    Public Const IS_RECURSE As String = "isRecurse"
    Public Const START_DIR As String = "startDir"
    Public Const FILENAME_WITH_PATH As String = "dirPath"
    Public Const FILENAME As String = "fileName"
    Public Const SER_NUM As String = "serNum"
    Public Const CP_TYPE As String = "type"
    Public Const CP_PROTOTYPE As String = "prototype"
    Public Const IS_ALL_CAPS As String = "allCaps"
    Public Const CP_LENGTH As String = "length"
    Public Const CP_DISPLAY_NAME As String = "displayName"
    Public Const IS_EDITABLE As String = "editable"
    Public Const IS_VISIBLE As String = "visible"
    Public Const CP_ALIGNMENT As String = "alignment"
    Public Const MAX_WIDTH_STRING As String = "maxWidthString"
    Public Const IS_PRINT_COLUMN As String = "isPrintColumn"


#End Region

#Region " Methods"

    ''' <summary>
    ''' Rebuilds ds for the selected frame. It adds three fixed columns (hidden path key,
    ''' auto-numbered serial, file name), then one column per custom property definition, each
    ''' carrying its display settings in ExtendedProperties. The earlier DataSet is disposed, so
    ''' anything still holding its tables no longer sees the new one.
    ''' </summary>
    Public Sub createDS()

        ' initialize ds if necessary
        If ds IsNot Nothing Then
            ds.Dispose()
        End If
        ds = New DataSet

        ' add column prop data columns to datatable
        Dim dt As DataTable = ds.Tables.Add(APP_NAME)
        Dim dc As DataColumn = dt.Columns.Add(FILENAME_WITH_PATH)
        ' set the column property (as a dataColumn prop
        ' for initial values. Used later during mapping XML to Columns
        dc.Caption = "File Name With Path"
        Dim dcArr(0) As DataColumn
        dcArr(0) = dc
        ' The full path is the primary key, so adding a second row with the same path throws.
        dt.PrimaryKey = dcArr
        ' Hidden mapping keeps the key column out of the report, and its print flag 0 marks it as
        ' not printed, while custom columns default to -1.
        dc.ColumnMapping = MappingType.Hidden
        dc.ExtendedProperties.Add(IS_PRINT_COLUMN, 0)
        dc = dt.Columns.Add(SER_NUM, Type.GetType("System.Int32"))
        dc.Caption = "S#"
        ' Serial numbers start at 1 and rise by 1 per added row, so the third file loaded gets 3.
        dc.AutoIncrement = True
        dc.AutoIncrementSeed = 1
        dc.AutoIncrementStep = 1
        dc = dt.Columns.Add(FILENAME) ' cpTag
        dc.Caption = "File Name"

        ' add columns from xml data
        Dim colProp As XmlAttribute
        Dim oNodes As XmlNodeList
        Dim oNode As XmlNode
        Dim tmpNode As XmlNode
        Dim oNodeList As Collection

        Dim attribs As XmlAttributeCollection

        Dim nmTable As New NameTable
        Dim nsmgr As New XmlNamespaceManager(nmTable)
        nsmgr.AddNamespace("ns", swCP3_XML_NS)

        ' selFrame is placed inside single quotes in the path; it must match a frame in xmlDOM,
        ' since no match leaves oNode as Nothing.
        Dim xPath As String = "/ns:root/ns:frame[attribute::name='" & selFrame & "']"
        oNode = xmlDOM.SelectSingleNode(xPath, nsmgr) ' select the required frame
        ' Picks up both single custProp entries and custPropList groups under every group of the
        ' frame, in document order.
        xPath = "ns:group/ns:custProp|ns:group/ns:custPropList"
        oNodes = oNode.SelectNodes(xPath, nsmgr)

        For Each oNode In oNodes
            oNodeList = New Collection
            ' A custPropList contributes each of its children as a separate column, while a
            ' custProp contributes itself, so the inner loop only handles individual property
            ' nodes.
            If oNode.Name = "custPropList" Then
                ' add all child nodes if "custPropList"
                For Each oChildNode As XmlNode In oNode.ChildNodes
                    oNodeList.Add(oChildNode)
                Next
            Else
                ' add the node itself
                oNodeList.Add(oNode)
            End If

            ' add custom properties from the xml file
            For Each tmpNode In oNodeList
                attribs = tmpNode.Attributes
                ' A node without a CPTag attribute, or with a CPTag already used as a column name,
                ' throws here and is skipped by the empty Catch. An error later in the attribute
                ' loop leaves the column added with only some settings applied.
                Try
                    dc = dt.Columns.Add(attribs.GetNamedItem("CPTag").Value)

                    'add dataColumn's attributes to its extendedProp
                    With dc
                        ' Defaults go in first so every custom column has the full set of keys
                        ' even when the XML leaves attributes out.
                        .ExtendedProperties.Add(MAX_WIDTH_STRING, "")
                        .ExtendedProperties.Add(CP_TYPE, "standard")
                        .ExtendedProperties.Add(CP_PROTOTYPE, "")
                        .ExtendedProperties.Add(CP_LENGTH, 100)
                        .ExtendedProperties.Add(IS_ALL_CAPS, False)
                        .ExtendedProperties.Add(CP_DISPLAY_NAME, "")
                        .ExtendedProperties.Add(IS_EDITABLE, True)
                        .ExtendedProperties.Add(IS_VISIBLE, True) 'True
                        .ExtendedProperties.Add(CP_ALIGNMENT, HorizontalAlignment.Left)
                        .ExtendedProperties.Add(IS_PRINT_COLUMN, -1) 'True
                    End With

                    ' Matching attributes overwrite the typed defaults with their raw text:
                    ' length="40" replaces the Integer 100 with the string "40". Attribute names
                    ' not listed are ignored.
                    For Each colProp In attribs

                        Select Case colProp.Name
                            Case CP_TYPE
                                dc.ExtendedProperties(CP_TYPE) = colProp.Value
                            Case CP_LENGTH
                                dc.ExtendedProperties(CP_LENGTH) = colProp.Value
                            Case CP_PROTOTYPE
                                dc.ExtendedProperties(CP_PROTOTYPE) = colProp.Value
                            Case IS_ALL_CAPS
                                dc.ExtendedProperties(IS_ALL_CAPS) = colProp.Value
                            Case CP_DISPLAY_NAME
                                dc.ExtendedProperties(CP_DISPLAY_NAME) = colProp.Value
                            Case IS_EDITABLE
                                dc.ExtendedProperties(IS_EDITABLE) = colProp.Value
                            Case IS_VISIBLE
                                dc.ExtendedProperties(IS_VISIBLE) = colProp.Value
                                If Not CBool(colProp.Value) Then
                                    'hide this column
                                    dc.ColumnMapping = MappingType.Hidden
                                End If
                            Case "reportTextAlignment"
                                ' Any alignment text other than left, right or center keeps the
                                ' Left default.
                                Select Case colProp.Value

                                    Case "left"
                                        dc.ExtendedProperties(CP_ALIGNMENT) = HorizontalAlignment.Left

                                    Case "right"
                                        dc.ExtendedProperties(CP_ALIGNMENT) = HorizontalAlignment.Right

                                    Case "center"
                                        dc.ExtendedProperties(CP_ALIGNMENT) = HorizontalAlignment.Center

                                End Select
                            Case "reportPrintColumn"
                                ' Stored as -1 or 0 rather than as a Boolean, the same form as the
                                ' path column's 0.
                                dc.ExtendedProperties(IS_PRINT_COLUMN) = IIf(CBool(colProp.Value), -1, 0) 'True
                        End Select

                    Next
                    ' Only standalone custProp nodes take displayName as caption; columns from a
                    ' custPropList keep the default caption, their column name, which is the
                    ' CPTag.
                    If oNode.Name <> "custPropList" Then
                        dc.Caption = CStr(dc.ExtendedProperties.Item(CP_DISPLAY_NAME))
                    End If
                Catch ex As Exception

                End Try
            Next
        Next

        ' Locks the path and file name columns now that the table is built; loadCP unlocks them
        ' only while adding rows.
        lockSpecialColumns()

        ' create datra table of delete rows and columns
        dtErasedRows = ds.Tables(APP_NAME).Clone
        dtErasedColumns = ds.Tables.Add("dtErasedColumns")
        ' Reuses the one-element key array, so the column name becomes this table's primary key
        ' and each erased column can be recorded once.
        dcArr(0) = dtErasedColumns.Columns.Add("colName")
        dtErasedColumns.PrimaryKey = dcArr
        dtErasedColumns.Columns.Add("colDisplayName")


    End Sub

    ''' <summary>
    ''' Loads xmlFile through a schema-validating reader with DTD processing prohibited. Any load or
    ''' validation error is shown in a message box and End stops the whole application, so the
    ''' function only returns a fully loaded document.
    ''' </summary>
    Public Function readXMLfile(ByVal xmlFile As String) As XmlDocument
        Dim objXMLreader As New Xml.XmlTextReader(xmlFile)
        objXMLreader.DtdProcessing = DtdProcessing.Prohibit
        Dim objXMLvalidator As New Xml.XmlValidatingReader(objXMLreader)
        objXMLvalidator.ValidationType = ValidationType.Schema
        Dim objXMLdoc As XmlDocument
        Try
            objXMLdoc = New XmlDocument
            objXMLdoc.Load(objXMLvalidator)
        Catch ex As Exception
            MsgBox(ex.Message)
            End
        Finally
            objXMLreader.Close()
            objXMLvalidator.Close()
        End Try
        Return objXMLdoc
    End Function

    ''' <summary>
    ''' Reads the saved settings into selFrameNum, startDir and isRecurse. When the key is absent,
    ''' OpenSubKey returns Nothing and readReg falls back to defaults. The Close call then throws,
    ''' which sends control to createReg to write and reread the defaults.
    ''' </summary>
    Public Function readRegVal() As Boolean
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            regKey = Registry.CurrentUser.OpenSubKey(APP_REG_KEY, False)
            readReg(regKey)
            regKey.Close()
        Catch
            createReg()
        End Try
    End Function

    Private Sub createReg()
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            regKey = Registry.CurrentUser.CreateSubKey(APP_REG_KEY)


            ' Defaults are written as text: frame 0, no recursion, start at the C: root.
            regKey.SetValue(FRAME, "0")
            regKey.SetValue(IS_RECURSE, "False")
            regKey.SetValue(START_DIR, "c:\")
            readReg(regKey)
            regKey.Close()
        Catch
            MessageBox.Show("Cannot read registry")
        End Try
    End Sub

    ''' <summary>
    ''' Any failure resets all three settings to defaults, even ones already read. That includes a
    ''' Nothing key, or a missing frame value, where GetValue returns Nothing and ToString throws.
    ''' </summary>
    Private Sub readReg(ByRef regKey As Microsoft.Win32.RegistryKey)
        Try
            selFrameNum = CInt((regKey.GetValue(FRAME, Nothing)).ToString)
            startDir = (regKey.GetValue(START_DIR, "c:\")).ToString
            ' Only the exact text False turns recursion off; any other stored text, "0" included,
            ' turns it on.
            If (regKey.GetValue(IS_RECURSE, "False")).ToString = "False" Then
                isRecurse = False
            Else
                isRecurse = True
            End If
        Catch
            selFrameNum = 0
            startDir = "c:\"
            isRecurse = False
        End Try
    End Sub

    Public Sub saveRegVal()
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            ' Opened writable; if the key was never created by readRegVal or createReg, the
            ' Nothing key lands in the Catch.
            regKey = Registry.CurrentUser.OpenSubKey(APP_REG_KEY, True)
            regKey.SetValue(FRAME, CStr(selFrameNum))
            regKey.SetValue(START_DIR, startDir)
            ' The Boolean is stored by its text, True or False, which is the form readReg compares
            ' against.
            regKey.SetValue(IS_RECURSE, isRecurse)
            regKey.Close()
        Catch
            MessageBox.Show("Unable to save to registry")
        End Try
    End Sub

    ''' <summary>
    ''' alFiles must already exist. Results are appended, never cleared, and a file matched by two
    ''' patterns is added once.
    ''' </summary>
    Public Sub getFiles(ByVal startDir As String, ByRef isRecurse As Boolean, ByRef patternList As ArrayList)
        Dim fileName As Object
        Dim i As Integer
        Dim tmpArr() As String
        Dim subDir As String
        Try
            For Each fileName In patternList
                tmpArr = System.IO.Directory.GetFiles(startDir, CStr(fileName))
                For i = 0 To tmpArr.Length - 1
                    ' InStr returns 0 when ~$ is absent, so a path is skipped if ~$ appears
                    ' anywhere in its folder or file name.
                    If InStr(1, tmpArr(i), "~$") <= 0 And Not alFiles.Contains(tmpArr(i)) Then
                        alFiles.Add(tmpArr(i))
                    End If
                Next
            Next
            ' Each subfolder gets the same patterns. An exception stops only the call it occurs
            ' in, after showing it, and the calling level goes on with its next subfolder.
            If isRecurse Then
                For Each subDir In System.IO.Directory.GetDirectories(startDir)
                    getFiles(subDir, isRecurse, patternList)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the table built by createDS with one row per path in alFiles, in list order, letting
    ''' rwCustomProperties read each file's values into a new row.
    ''' </summary>
    Public Sub loadCP()

        ' data table
        Dim dt As DataTable = ds.Tables(APP_NAME)
        Dim i As Integer

        ' Seeds each column's max width string with its caption, so padding later starts from at
        ' least the header text; the serial column gets none.
        For i = 0 To dt.Columns.Count - 1
            ' do not add maximum string length for
            ' SL# column
            If dt.Columns(i).ColumnName = SER_NUM Then GoTo nextIncrement

            'dataColumn caption added to 
            ' dataColumn attribute that stores the initial
            ' value of the max width string
            ' (for use in max width padding of string values
            dt.Columns(i).ExtendedProperties(MAX_WIDTH_STRING) = dt.Columns(i).Caption
nextIncrement:
        Next

        ' data row
        Dim dr As DataRow

        ' The path and file name columns are read-only after createDS, so they are unlocked while
        ' rows are filled and locked again below.
        unlockSpecialColumns()

        ' read custom props from files and add rows to the data table
        For Each fileName As Object In alFiles
            dr = dt.NewRow
            rwCustomProperties(fileName.ToString, dr, RW_mode.read)
            dt.Rows.Add(dr)
        Next

        Err.Clear()
        lockSpecialColumns()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' This and lockSpecialColumns look the table and columns up by name, so both need createDS to
    ''' have run.
    ''' </summary>
    Public Sub unlockSpecialColumns()
        ds.Tables(APP_NAME).Columns(FILENAME_WITH_PATH).ReadOnly = False
        ds.Tables(APP_NAME).Columns(FILENAME).ReadOnly = False
    End Sub

    Public Sub lockSpecialColumns()
        ds.Tables(APP_NAME).Columns(FILENAME_WITH_PATH).ReadOnly = True
        ds.Tables(APP_NAME).Columns(FILENAME).ReadOnly = True
    End Sub

    ''' <summary>
    ''' Finds the add-in folder. The ProgID's Clsid key gives a class id, and that class's
    ''' InprocServer32 default value is the DLL path, cut after its last backslash:
    ''' C:\Tools\swCP3\addin.dll gives C:\Tools\swCP3\. Any failure, such as an unregistered add-in,
    ''' falls back to this program's own folder.
    ''' </summary>
    Public Function getswCP3Dir() As String
        ' get swCP3 from which to launch swCP3report from
        Dim regKey As Microsoft.Win32.RegistryKey
        Dim path0 As String
        Dim path1 As String
        Try
            regKey = Registry.ClassesRoot.OpenSubKey("swCP3.swAddIn\\Clsid", False)
            path0 = CStr(regKey.GetValue("", ""))
            regKey.Close()

            regKey = Registry.ClassesRoot.OpenSubKey("CLSID\\" & path0 & "\\InprocServer32")
            path1 = CStr(regKey.GetValue("", ""))
            regKey.Close()
            path0 = Left(path1, InStrRev(path1, "\"))

        Catch ex As Exception
            path0 = Left(Application.ExecutablePath, InStrRev(Application.ExecutablePath, "\"))
        End Try
        Return path0
    End Function

    ''' <summary>
    ''' Returns the rows the default view would show, in its order, by passing the view's RowFilter
    ''' and Sort to Select.
    ''' </summary>
    Public Function getFilteredSortedRows() As DataRow()

        Dim rowFilter As String
        Dim sort As String
        Dim drArr() As DataRow

        'create arraylist to hold selected rows sorted as per datagrid
        rowFilter = ds.Tables(APP_NAME).DefaultView.RowFilter.Trim
        sort = ds.Tables(APP_NAME).DefaultView.Sort.Trim
        drArr = ds.Tables(APP_NAME).Select(rowFilter, sort)
        ' With no filter and no sort, the array is refilled from the Rows collection so rows come
        ' back in insertion order.
        If rowFilter = "" And sort = "" Then
            ds.Tables(APP_NAME).Rows.CopyTo(drArr, 0)
        End If
        Return drArr
    End Function

#End Region

End Module
