Imports Inventor

''' <summary>Job 12: the production-data table on a drawing, at the clicked point (behind the licence check).</summary>
Public Class ProductionDataTests
    Inherits AddInTest

    ''' <summary>
    ''' Each case gives the sample exchange file, the calculation type name, the index and type
    ''' number handed to PartDataFile and SetProdProperty, the template file in the base directory,
    ''' and one template key together with the table value expected for it.
    ''' </summary>
    <Theory>
    <InlineData("GearPair.xml", "GearPair", 0, 0, "Manufacturingdata.xml", "gear_z", "20")>
    <InlineData("Zahnwelle.xml", "Zahnwelle", 1, 1, "ManufacturingdataZW.xml", "gear_z", "-14")>
    <InlineData("BevelGearPair.xml", "BevelGearPair", 1, 2, "ManufacturingdataBG.xml", "bevelgear_teethCount_rad", "40")>
    Public Sub TableAtTheClickedPointHoldsTheTemplateRowsAndTheGearValues(sample As String, type As String, idx As Short,
                                                                         typ As Integer, template As String, key As String, value As String)
        Start()
        Exchange(sample)
        fileError = False
        ' A typ of 2 creates a bevel gear object and any other value creates a spur gear object,
        ' matching the typ that SetProdProperty receives below.
        If typ = 2 Then bevelgear = New ClBevelgear Else gear = New ClGear
        Assert.True(PartDataFile(type, idx, loaddataCAD(type, 0, False)))
        ' The click at (12, 8) is queued before SetProdProperty runs, because SetProdProperty asks
        ' for an insert point; the table position is checked against this click further down.
        ClickWhenAsked(App, 12, 8)
        SetProdProperty(typ)
        ' Exactly one prompt box must have been shown, and it must carry the insert-point text.
        Assert.Equal(T("select_insert_point"), Assert.Single(Boxes).Prompt)
        Dim sheet = Assert.IsType(Of DrawingDocument)(App.ActiveDocument).ActiveSheet
        Dim table = Assert.Single(sheet.CustomTables.Cast(Of CustomTable))
        Assert.Equal({12.0, 8.0}, {table.Position.X, table.Position.Y})

        Dim tpl As New XmlDocument
        tpl.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, template))
        Dim headline = T(Attr(tpl, "TABLE", "headline"))
        ' For the bevel case (typ 2), the title is the translated headline followed by ": gerade";
        ' the other cases use the translated headline alone.
        Assert.Equal(If(typ = 2, headline & ": gerade", headline), table.Title)
        Dim inserts = tpl.GetElementsByTagName("INSERT").Cast(Of XmlElement).Where(Function(i) CBool(i.GetAttribute("visible"))).ToList()
        Dim columns = tpl.GetElementsByTagName("COLUMN").Cast(Of XmlElement).ToList()
        ' Hidden template columns are removed; every visible INSERT is a row.
        Assert.Equal(columns.Where(Function(c) CBool(c.GetAttribute("visible"))).Count, table.Columns.Count)
        Assert.Equal(inserts.Count, table.Rows.Count)
        Dim found = False
        For r = 0 To inserts.Count - 1
            ' Table rows are indexed from 1, so template INSERT r is table row r + 1.
            Dim cells = table.Rows(r + 1).Cast(Of Cell).Select(Function(c) c.Value).ToList()
            ' The col1 attribute holds a text key that is translated through T, while col2 is
            ' compared exactly as written.
            Assert.Equal(T(inserts(r).GetAttribute("col1")), cells(0))
            Assert.Equal(inserts(r).GetAttribute("col2"), cells(1))
            ' Cell c maps to attribute "col" & (c + 1); for example, cells(2) is checked against
            ' col3 whenever col3 names the key.
            For c = 2 To cells.Count - 1
                If inserts(r).GetAttribute("col" & (c + 1)) = key Then Assert.Equal(value, cells(c)) : found = True
            Next
        Next
        ' The test fails if the key matched no cell, so a template that drops the key cannot pass
        ' without any value check.
        Assert.True(found, key & " is in no table cell")
    End Sub

    <Fact>
    Public Sub SplineTableGivesItsModuleAsTransverseModule()
        Start()
        Exchange("Zahnwelle.xml")
        fileError = False
        gear = New ClGear
        Assert.True(PartDataFile("Zahnwelle", 1, ""))
        ' With empty data, the spline sample still reports a transverse module of "2".
        Assert.Equal("2", GetTableData("gear_m_t"))
    End Sub

    <Fact>
    Public Sub TemplateWithTwoHiddenColumnsLeavesTheOtherTwo()
        Start()
        Dim tpl As New XmlDocument
        tpl.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Manufacturingdata.xml"))
        ' The edited template is saved into SettingsDir before the gear data is loaded and the
        ' table is built.
        CType(tpl.SelectSingleNode("//COLUMN[@id='1']"), XmlElement).SetAttribute("visible", "false")
        IO.Directory.CreateDirectory(SettingsDir)
        tpl.Save(IO.Path.Combine(SettingsDir, "Manufacturingdata.xml"))
        Exchange("GearPair.xml")
        fileError = False
        gear = New ClGear
        Assert.True(PartDataFile("GearPair", 0, ""))
        ClickWhenAsked(App, 12, 8)
        SetProdProperty(0)
        Assert.Equal(T("select_insert_point"), Assert.Single(Boxes).Prompt)
        Dim table = Assert.Single(CType(App.ActiveDocument, DrawingDocument).ActiveSheet.CustomTables.Cast(Of CustomTable))
        ' Both the titles and their order must match: designation first, then value.
        Assert.Equal({T("tab_col_designation"), T("tab_col_value")}, table.Columns.Cast(Of Column).Select(Function(c) c.Title))
    End Sub
End Class
