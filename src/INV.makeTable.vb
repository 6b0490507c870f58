' Builds an Inventor custom table of manufacturing data on a drawing sheet from an XML layout file
' in the user's application-data folder. The file is chosen by table kind and copied there from
' the program folder when it is missing. It is then read in passes: font definitions, the table
' settings with their column, row and cell definitions, and the visible INSERT entries that become
' data rows. These passes fill the title, content, width and height arrays for CustomTables.Add.
' Borders, text styles and justification are applied after that, and hidden columns are deleted
' last. Exceptions are shown in a message box and not thrown on.
Imports System.IO
Imports System.Xml
Imports Inventor

Partial Module INV

    ''' <summary>
    ''' Places one table at pnt on oSheet. typ 0 and 1 select their own XML files, and any other
    ''' value selects a bevel-gear file. The choice between the spiral and plain bevel-gear file
    ''' depends on bevelgear.modulName. None of the ByRef arguments is reassigned here.
    ''' </summary>
    Private Sub makeTable(ByRef oSheet As Inventor.Sheet, ByRef pnt As Inventor.Point2d, ByRef typ As Integer)
        Dim folderPath As String
        Dim fileName As String
        Dim transGeo As Inventor.TransientGeometry = Nothing
        Dim sketchLine As Inventor.SketchLine = Nothing
        Dim anzahlSpalten As Integer
        Dim anzahlZeilen As Integer
        Dim randfarbe As Inventor.Color = Nothing
        Dim nodeList As XmlNodeList
        Dim columnNodes As List(Of XmlNode) = Nothing
        Dim rowNodes As List(Of XmlNode) = Nothing
        Dim cellNodes As List(Of XmlNode) = Nothing
        Dim fontNodes As List(Of XmlNode) = Nothing
        Dim datanodes As List(Of XmlNode) = Nothing
        Dim visibleInserts As New List(Of XmlNode)
        Dim listIDs As New List(Of Integer)
        Try
            folderPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\eAssistant\"
            ' typ 2 falls through to the bevel-gear branches, which is also the case that appends
            ' the tooth trace name to the headline further down.
            If typ = 0 Then
                fileName = "Manufacturingdata.xml"
            ElseIf typ = 1 Then
                fileName = "ManufacturingdataZW.xml"
            ElseIf bevelgear.modulName = "SpiralBevelGearApplet" Then
                fileName = "ManufacturingdataSpiralBG.xml"
            Else
                fileName = "ManufacturingdataBG.xml"
            End If
            Dim finalPath As String = folderPath & fileName
            ' The user copy is created only when absent, so an existing file is never overwritten
            ' and edits to it persist across runs.
            If Not Directory.Exists(folderPath) Then Directory.CreateDirectory(folderPath)
            If Not (System.IO.File.Exists(finalPath)) Then
                Dim srcPath As String = My.Application.Info.DirectoryPath & "\" & fileName
                System.IO.File.Copy(srcPath, finalPath)
            End If
            ' The table always has four columns, so only the first four COLUMN definitions are
            ' used for titles, contents, widths and justification.
            anzahlSpalten = 4
            ' Dir returns an empty string for a missing file, so no table is built if the copy did
            ' not produce one.
            If Dir(finalPath) <> "" Then
                Dim xmlDoc As New XmlDocument
                xmlDoc.Load(finalPath)
                Dim xNode As XmlNode = Nothing
                Dim subNode As XmlNode = Nothing
                Dim childNodes As XmlNodeList
                Dim columnNode As XmlNode = Nothing
                Dim xmlAttribut As XmlAttribute

                Dim headline As String = ""
                Dim fontid As Integer
                Dim fontinhaltid As Integer
                Dim fontinhalt As String = ""
                Dim cellID As Integer
                Dim rowIDID As Integer

                Dim globaleSchrift As Boolean
                Dim rand As Boolean
                Dim randbreite As Double
                Dim gitternetzbreite As Double
                Dim uberschrift As Boolean
                Dim kopfzeile As Boolean
                Dim hiddenColumnIDs As New List(Of String)
                Dim value As String
                Dim temp As String
                Dim gesTable As CustomTable = Nothing

                Dim stylesManager As Inventor.DrawingStylesManager = Nothing
                Dim oTableFormat As Inventor.TableFormat = Nothing
                Dim schriftformat As TextStylesEnumerator = Nothing
                Dim schriftstil As TextStyle = Nothing
                Dim arrfontStyle(1) As TextStyle
                Dim tbTitles() As String

                ' Only the first FONTTYPE element is read. Its userstyle flag later decides
                ' whether any text styles are set on the table.
                nodeList = xmlDoc.GetElementsByTagName("FONTTYPE")
                If Not nodeList Is Nothing Then
                    ' CType converts the attribute string to Boolean, accepting "True"/"False" or
                    ' numeric text. Any other value throws and ends in the message box.
                    globaleSchrift = CType(nodeList.Item(0).Attributes.GetNamedItem("userstyle").Value, Boolean)
                    nodeList = nodeList(0).ChildNodes
                    fontNodes = New List(Of XmlNode)
                    For Each xNode In nodeList
                        If xNode.Name = "FONT" Then fontNodes.Add(xNode)
                    Next
                End If
                nodeList = xmlDoc.GetElementsByTagName("TABLETYPE")
                If Not nodeList Is Nothing Then
                    nodeList = nodeList(0).ChildNodes
                    If Not nodeList Is Nothing Then
                        For Each xNode In nodeList
                            Select Case xNode.Name
                                Case "TABLE"
                                    ' The headline attribute is a key passed through lang.getText,
                                    ' not display text.
                                    headline = lang.getText(xNode.Attributes.GetNamedItem("headline").Value)
                                    If typ = 2 Then headline &= ": " & GetTableData("bevelgear_toothTraceName")
                                    ' fontid first holds the TABLE's font and is later used for
                                    ' the title style. The column-header branch may overwrite it
                                    ' with the header font.
                                    fontid = Convert.ToInt32(xNode.Attributes.GetNamedItem("font").Value)
                                    xmlAttribut = CType(xNode.Attributes.GetNamedItem("fontcontent"), XmlAttribute)
                                    ' A missing fontcontent attribute leaves fontinhaltid at 0,
                                    ' which later triggers a lookup of the content font through
                                    ' the row and cell definitions.
                                    If xmlAttribut Is Nothing Then
                                        fontinhaltid = 0
                                    Else
                                        fontinhaltid = Convert.ToInt32(xmlAttribut.Value)
                                    End If
                                    ' Border colour comes from three integer attributes with
                                    ' opacity 1 and is used for both the inside and outside lines.
                                    randfarbe = InvApp.TransientObjects.CreateColor(Convert.ToInt32(xNode.Attributes.GetNamedItem("borderred").Value), Convert.ToInt32(xNode.Attributes.GetNamedItem("bordergreen").Value), Convert.ToInt32(xNode.Attributes.GetNamedItem("borderblue").Value), 1)
                                    ' Val reads the leading number of the string and yields 0 for
                                    ' non-numeric text, so a bad width does not throw.
                                    randbreite = Val(xNode.Attributes.GetNamedItem("borderwidth").Value)
                                    rand = CType(xNode.Attributes.GetNamedItem("userstyle").Value, Boolean)
                                    xmlAttribut = CType(nodeList(0).Attributes.GetNamedItem("gridwidth"), XmlAttribute)
                                    If Not (xmlAttribut Is Nothing) Then
                                        ' A missing gridwidth falls back to 1. A missing
                                        ' showheadline falls back to showing the title.
                                        gitternetzbreite = Val(xmlAttribut.Value)
                                    Else
                                        gitternetzbreite = 1
                                    End If
                                    xmlAttribut = CType(nodeList(0).Attributes.GetNamedItem("showheadline"), XmlAttribute)
                                    If Not (xmlAttribut Is Nothing) Then
                                        uberschrift = CType(xmlAttribut.Value, Boolean)
                                    Else
                                        uberschrift = True
                                    End If
                                ' columnNode keeps the COLUMNTYPE element itself, whose optional
                                ' font attribute is checked before the per-cell font lookup.
                                Case "COLUMNTYPE"
                                    columnNode = xNode
                                    childNodes = xNode.ChildNodes
                                    columnNodes = New List(Of XmlNode)
                                    For Each subNode In childNodes
                                        If subNode.Name = "COLUMN" Then columnNodes.Add(subNode)
                                    Next
                                Case "ROWTYPE"
                                    childNodes = xNode.ChildNodes
                                    rowNodes = New List(Of XmlNode)
                                    For Each subNode In childNodes
                                        If subNode.Name = "ROW" Then rowNodes.Add(subNode)
                                    Next
                                Case "CELLTYPE"
                                    childNodes = xNode.ChildNodes
                                    cellNodes = New List(Of XmlNode)
                                    For Each subNode In childNodes
                                        If subNode.Name = "CELL" Then cellNodes.Add(subNode)
                                    Next
                            End Select
                        Next
                    End If
                End If
                ' kopfzeile becomes True as soon as one visible column has a non-empty header
                ' attribute. Ids of invisible columns are collected as strings for deletion at the
                ' end.
                If Not columnNodes Is Nothing Then
                    anzahlZeilen = 0
                    kopfzeile = False
                    For Each xNode In columnNodes
                        If xNode.Name = "COLUMN" Then
                            Dim visib As Boolean = CType(xNode.Attributes.GetNamedItem("visible").Value, Boolean)
                            If visib Then
                                value = xNode.Attributes.GetNamedItem("header").Value
                                If Not value = "" And Not kopfzeile Then kopfzeile = True
                            Else
                                hiddenColumnIDs.Add(xNode.Attributes.GetNamedItem("id").Value)
                            End If
                        End If
                    Next
                End If
                nodeList = xmlDoc.GetElementsByTagName("DATA")
                If Not nodeList Is Nothing Then
                    nodeList = nodeList(0).ChildNodes
                    datanodes = New List(Of XmlNode)
                    For Each xNode In nodeList
                        If xNode.Name = "INSERT" Then datanodes.Add(xNode)
                    Next
                    ' visibleInserts keeps the visible INSERT nodes in document order, so row
                    ' index r of the table corresponds to visibleInserts(r).
                    For Each xNode In datanodes
                        If xNode.Name = "INSERT" Then
                            Dim visib As Boolean = CType(xNode.Attributes.GetNamedItem("visible").Value, Boolean)
                            If visib Then
                                ' Each visible INSERT becomes one table row, so anzahlZeilen ends
                                ' up as the row count passed to Inventor.
                                anzahlZeilen = anzahlZeilen + 1
                                rowIDID = Convert.ToInt32(xNode.Attributes.GetNamedItem("row").Value)
                                For Each subNode In rowNodes
                                    If Convert.ToInt32(subNode.Attributes.GetNamedItem("id").Value) = rowIDID Then Exit For
                                Next
                                visibleInserts.Add(xNode)
                            End If
                        End If
                    Next
                End If
                ReDim tbTitles(anzahlSpalten - 1)
                Dim columnCounter As Short
                Dim rowCounter As Short
                Dim CELL As String
                For columnCounter = 0 To anzahlSpalten - 1
                    ' Without any header text all titles stay empty, and the heading is switched
                    ' off after the fonts are applied.
                    If kopfzeile Then
                        xNode = columnNodes.Item(columnCounter)
                        CELL = lang.getText(xNode.Attributes.GetNamedItem("header").Value)
                        ' An empty translated header is replaced by a single space, so that column
                        ' still gets a non-empty title.
                        If CELL = "" Then CELL = " "
                        tbTitles(columnCounter) = CELL
                    Else
                        tbTitles(columnCounter) = ""
                    End If
                Next
                Dim tbContents() As String
                ' Contents form one flat row-major array. Row r, column c goes to r * 4 + c, so
                ' row 2, column 1 lands at index 9.
                ReDim tbContents(anzahlZeilen * anzahlSpalten - 1)
                Dim wert As String
                Dim gridID As Short
                For rowCounter = 0 To anzahlZeilen - 1
                    For columnCounter = 0 To anzahlSpalten - 1
                        xNode = visibleInserts.Item(rowCounter)
                        subNode = columnNodes.Item(columnCounter)
                        ' The column id is shifted by one to form the attribute name on the
                        ' INSERT. Id 0 reads "col1" and id 2 reads "col3".
                        gridID = Convert.ToInt16(subNode.Attributes.GetNamedItem("id").Value)
                        gridID += 1
                        CELL = "col" & gridID
                        wert = xNode.Attributes.GetNamedItem(CELL).Value
                        ' col1 holds a text key that is translated, col2 is copied as written, and
                        ' every other column holds a key resolved through GetTableData.
                        Select Case CELL
                            Case "col1"
                                tbContents(rowCounter * anzahlSpalten + columnCounter) = lang.getText(wert)
                            Case "col2"
                                tbContents(rowCounter * anzahlSpalten + columnCounter) = wert
                            Case Else
                                tbContents(rowCounter * anzahlSpalten + columnCounter) = GetTableData(wert)
                        End Select

                    Next
                Next
                Dim tbLaenge(anzahlSpalten - 1) As Double
                For columnCounter = 0 To anzahlSpalten - 1
                    ' Widths from the XML are divided by 10 before reaching Inventor, so a width
                    ' of 35 becomes 3.5.
                    tbLaenge(columnCounter) = Val(columnNodes.Item(columnCounter).Attributes.GetNamedItem("width").Value) / 10
                Next
                Dim tbHeight(anzahlZeilen - 1) As Double
                For columnCounter = 0 To anzahlZeilen - 1
                    xNode = visibleInserts.Item(columnCounter)
                    rowIDID = Convert.ToInt32(xNode.Attributes.GetNamedItem("row").Value)
                    ' Each INSERT's row attribute is matched against ROW ids. Without a match, For
                    ' Each leaves subNode on the last ROW, and that ROW's height is used.
                    For Each subNode In rowNodes
                        If Convert.ToInt32(subNode.Attributes.GetNamedItem("id").Value) = rowIDID Then Exit For
                    Next
                    tbHeight(columnCounter) = Val(subNode.Attributes.GetNamedItem("height").Value) / 10
                Next
                ' Title, position, column and row counts, titles, flat contents, widths and
                ' heights are all passed in a single Add call. Everything after this only adjusts
                ' the created table.
                gesTable = oSheet.CustomTables.Add(headline, pnt, anzahlSpalten, anzahlZeilen, tbTitles, tbContents, tbLaenge, tbHeight)
                gesTable.ShowTitle = uberschrift
                oTableFormat = oSheet.CustomTables.CreateTableFormat
                stylesManager = InvApp.ActiveDocument.StylesManager
                schriftformat = stylesManager.TextStyles
                ' The format override is applied only when the TABLE's userstyle flag is set. Grid
                ' and border widths are divided by 10 like the sizes.
                If rand Then
                    oTableFormat.InsideLineColor = randfarbe
                    oTableFormat.InsideLineWeight = gitternetzbreite / 10
                    oTableFormat.OutsideLineColor = randfarbe
                    oTableFormat.OutsideLineWeight = randbreite / 10
                    gesTable.OverrideFormat = oTableFormat
                End If
                If globaleSchrift Then
                    If uberschrift Then
                        ' The title style is fetched only when the title is shown. arrfontStyle(0)
                        ' therefore stays Nothing otherwise, and the reuse checks below depend on
                        ' that.
                        arrfontStyle(0) = getTextStyle(gesTable, schriftformat, fontid, fontNodes)
                        gesTable.TitleTextStyle = arrfontStyle(0)
                    End If
                    If kopfzeile Then
                        ' The header font comes from COLUMNTYPE's font attribute when present.
                        ' Otherwise it is taken from the first column's row, then that ROW's cell,
                        ' then that CELL's font string.
                        xmlAttribut = CType(columnNode.Attributes.GetNamedItem("font"), XmlAttribute)
                        If xmlAttribut Is Nothing Then
                            rowIDID = Convert.ToInt32(columnNodes.Item(0).Attributes.GetNamedItem("row").Value)
                            For Each subNode In rowNodes
                                If Convert.ToInt32(subNode.Attributes.GetNamedItem("id").Value) = rowIDID Then Exit For
                            Next
                            cellID = Convert.ToInt32(subNode.Attributes.GetNamedItem("cell").Value)
                            For Each subNode In cellNodes
                                If Convert.ToInt32(subNode.Attributes.GetNamedItem("id").Value) = cellID Then Exit For
                            Next
                            temp = subNode.Attributes.GetNamedItem("font").Value
                            ' The font string is read up to its first semicolon, so "12;..." gives
                            ' id 12. Without a semicolon the loop ends with fontid left at the
                            ' TABLE font.
                            For rowCounter = 0 To temp.Length - 1
                                If temp(rowCounter) = ";" Then
                                    fontid = Convert.ToInt32(temp.Substring(0, rowCounter))
                                    Exit For
                                End If
                            Next
                        Else
                            fontid = Convert.ToInt32(xmlAttribut.Value)
                        End If
                        ' A style already obtained is reused when its name is GALBEDOR_FontID
                        ' followed by the wanted id. This avoids another getTextStyle call for the
                        ' same font.
                        If Not arrfontStyle(0) Is Nothing Then
                            If arrfontStyle(0).Name.Equals("GALBEDOR_FontID" & fontid) Then
                                gesTable.ColumnHeaderTextStyle = arrfontStyle(0)
                            Else
                                arrfontStyle(1) = getTextStyle(gesTable, schriftformat, fontid, fontNodes)
                                gesTable.ColumnHeaderTextStyle = arrfontStyle(1)
                            End If
                        Else
                            arrfontStyle(1) = getTextStyle(gesTable, schriftformat, fontid, fontNodes)
                            gesTable.ColumnHeaderTextStyle = arrfontStyle(1)
                        End If
                    End If
                    ' Content font from the TABLE's fontcontent wins. Otherwise the first visible
                    ' INSERT's row leads through ROW and CELL to a font string parsed like the
                    ' header font.
                    If fontinhaltid = 0 Then
                        rowIDID = Convert.ToInt32(visibleInserts.Item(0).Attributes.GetNamedItem("row").Value)
                        For Each subNode In rowNodes
                            If Convert.ToInt32(subNode.Attributes.GetNamedItem("id").Value) = rowIDID Then Exit For
                        Next
                        cellID = Convert.ToInt32(subNode.Attributes.GetNamedItem("cell").Value)
                        For Each subNode In cellNodes
                            If Convert.ToInt32(subNode.Attributes.GetNamedItem("id").Value) = cellID Then Exit For
                        Next
                        temp = subNode.Attributes.GetNamedItem("font").Value
                        For rowCounter = 0 To temp.Length - 1
                            If temp(rowCounter) = ";" Then
                                fontinhaltid = Convert.ToInt32(temp.Substring(0, rowCounter))
                                Exit For
                            End If
                        Next
                    End If
                    ' The data style reuses the title style, then the header style, when either
                    ' already has the wanted font id. getTextStyle is called only when neither
                    ' matches.
                    If Not arrfontStyle(0) Is Nothing Then
                        If arrfontStyle(0).Name.Equals("GALBEDOR_FontID" & fontinhaltid) Then
                            gesTable.DataTextStyle = arrfontStyle(0)
                        Else
                            If Not arrfontStyle(1) Is Nothing Then
                                If arrfontStyle(1).Name.Equals("GALBEDOR_FontID" & fontinhaltid) Then
                                    gesTable.DataTextStyle = arrfontStyle(1)
                                Else
                                    gesTable.DataTextStyle = getTextStyle(gesTable, schriftformat, fontinhaltid, fontNodes)
                                End If
                            Else
                                gesTable.DataTextStyle = getTextStyle(gesTable, schriftformat, fontinhaltid, fontNodes)
                            End If
                        End If
                    Else
                        If Not arrfontStyle(1) Is Nothing Then
                            If arrfontStyle(1).Name.Equals("GALBEDOR_FontID" & fontinhaltid) Then
                                gesTable.DataTextStyle = arrfontStyle(1)
                            Else
                                gesTable.DataTextStyle = getTextStyle(gesTable, schriftformat, fontinhaltid, fontNodes)
                            End If
                        Else
                            gesTable.DataTextStyle = getTextStyle(gesTable, schriftformat, fontinhaltid, fontNodes)
                        End If
                    End If
                End If
                ' This runs after the styles are set, whether or not the global font flag was set.
                If Not kopfzeile Then
                    gesTable.HeadingPlacement = HeadingPlacementEnum.kNoHeading
                End If
                ' Inventor's Columns collection is 1-based while columnNodes is 0-based, hence
                ' columnCounter - 1 for the XML side.
                For columnCounter = 1 To anzahlSpalten
                    xmlAttribut = CType(columnNodes.Item(columnCounter - 1).Attributes.GetNamedItem("contentjustification"), XmlAttribute)
                    If Not xmlAttribut Is Nothing Then
                        ' Any justification value other than left, center or right, or a missing
                        ' attribute, falls back to left alignment.
                        If xmlAttribut.Value = "left" Then
                            gesTable.Columns.Item(columnCounter).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        ElseIf xmlAttribut.Value = "center" Then
                            gesTable.Columns.Item(columnCounter).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextCenter
                        ElseIf xmlAttribut.Value = "right" Then
                            gesTable.Columns.Item(columnCounter).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                        Else
                            gesTable.Columns.Item(columnCounter).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        End If
                    Else
                        gesTable.Columns.Item(columnCounter).ValueHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                    End If
                    ' Header justification is set only when a heading exists, matching the
                    ' kNoHeading case above.
                    If kopfzeile Then
                        xmlAttribut = CType(columnNodes.Item(columnCounter - 1).Attributes.GetNamedItem("headerjustification"), XmlAttribute)
                        If Not xmlAttribut Is Nothing Then
                            If xmlAttribut.Value = "left" Then
                                gesTable.Columns.Item(columnCounter).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                            ElseIf xmlAttribut.Value = "center" Then
                                gesTable.Columns.Item(columnCounter).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextCenter
                            ElseIf xmlAttribut.Value = "right" Then
                                gesTable.Columns.Item(columnCounter).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextRight
                            Else
                                gesTable.Columns.Item(columnCounter).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                            End If
                        Else
                            gesTable.Columns.Item(columnCounter).TitleHorizontalJustification = HorizontalTextAlignmentEnum.kAlignTextLeft
                        End If
                    End If
                Next
                ' Columns are removed only after every column has been filled and justified. The
                ' hidden ids are in column order, so they are taken from the last back, and a
                ' deletion never shifts a column still to be deleted.
                If hiddenColumnIDs.Count > 0 Then
                    For columnCounter = hiddenColumnIDs.Count - 1 To 0 Step -1
                        For rowCounter = 1 To anzahlSpalten
                            ' The hidden id is compared as a string with each of the first four
                            ' column ids to find its 1-based position. An id outside those four
                            ' matches nothing and deletes nothing.
                            If hiddenColumnIDs.Item(columnCounter) = columnNodes.Item(rowCounter - 1).Attributes.GetNamedItem("id").Value Then
                                gesTable.Columns.Item(rowCounter).Delete()
                                Exit For
                            End If
                        Next
                    Next
                End If

            End If
        Catch ex As Exception
            ' The error is only reported. The method then carries on into the cleanup below and
            ' returns normally to the caller.
            MsgBox(Err.Description, , msgboxHeadline)
        End Try
        ' The cleanup runs after both the success and the error path and drops the references to
        ' the XML lists.
        listIDs = Nothing
        nodeList = Nothing
        columnNodes = Nothing
        rowNodes = Nothing
        cellNodes = Nothing
        fontNodes = Nothing
        datanodes = Nothing
        visibleInserts.Clear()

        ' ReleaseComObject drops the runtime wrapper's reference to the Inventor object, and the
        ' variable is cleared so it cannot be used after release.
        If Not transGeo Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(transGeo)
            transGeo = Nothing
        End If
        If Not sketchLine Is Nothing Then
            Runtime.InteropServices.Marshal.ReleaseComObject(sketchLine)
            sketchLine = Nothing
        End If

    End Sub

End Module
