' Stands in for the Inventor host program. It does the host's part for the add-in, and no more:
' it creates the stand-in Inventor.Application, creates the add-in from DALLETOR.dll by its ProgId
' (as Inventor does from the add-in's registration) and activates it, shows the add-in's ribbon tab
' (Part ribbon, or Drawing ribbon while a drawing is active) whose buttons execute their button
' definitions, shows the active document as text, passes clicks in the model area to the add-in
' as model clicks, lets the user fill the select set, lists the URLs the add-in opened, and
' deactivates the add-in when the window closes. It is not a CAD program: nothing is drawn.
Module HostProgram
    Public Const AddInProgId As String = "DALLETOR.INVSKAddIn"

    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, Sub(s, e) ShowError("Unhandled exception", e.Exception)
        Dim app As New Inventor.Application()
        Dim addIn As Inventor.ApplicationAddInServer = Nothing
        Try
            addIn = CreateAddIn(AddInProgId)
            ' FirstTime is passed as True on every start, while Inventor passes True only the
            ' first time the add-in is loaded.
            addIn.Activate(New Inventor.ApplicationAddInSite(app), True)
        Catch ex As Exception
            ShowError("Loading add-in " & AddInProgId, ex)
        End Try
        Application.Run(New HostForm(app, addIn))
    End Sub

    ''' <summary>Finds the class registered under progId in DALLETOR.dll and creates it.</summary>
    Function CreateAddIn(progId As String) As Inventor.ApplicationAddInServer
        Dim asm = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DALLETOR.dll"))
        For Each t In asm.GetTypes()
            Dim a = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
            If a IsNot Nothing AndAlso a.Value = progId Then
                Return CType(Activator.CreateInstance(t), Inventor.ApplicationAddInServer)
            End If
        Next
        Throw New TypeLoadException("No class with ProgId " & progId & " in " & asm.Location)
    End Function

    Sub ShowError(what As String, ex As Exception)
        If TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
        MessageBox.Show(what & ":" & vbCrLf & ex.ToString(), "Inventor host", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Module

Class HostForm
    Inherits Form

    Private ReadOnly app As Inventor.Application
    Private ReadOnly addIn As Inventor.ApplicationAddInServer
    Private ReadOnly ribbonBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 136, .AutoScroll = True}
    Private ReadOnly modelArea As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White, .BorderStyle = BorderStyle.FixedSingle}
    Private ReadOnly docText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .BackColor = Color.White, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font(FontFamily.GenericMonospace, 8.5F)}
    Private ReadOnly browserList As New ListBox With {.Dock = DockStyle.Bottom, .Height = 60}
    Private ReadOnly pickList As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .AutoSize = False, .Width = 320}
    Private ReadOnly statusLabel As New ToolStripStatusLabel()
    Private shownRibbon As String = ""
    Private lastClick As PointF? = Nothing
    Private filling As Boolean

    Sub New(app As Inventor.Application, addIn As Inventor.ApplicationAddInServer)
        Me.app = app
        Me.addIn = addIn
        Text = "Inventor host (stand-in) - " & HostProgram.AddInProgId
        Size = New Size(1200, 800)

        Dim tools As New ToolStrip()
        tools.Items.Add("New part", Nothing, Sub() RunCommand("New part", Sub() app.Documents.Add(Inventor.DocumentTypeEnum.kPartDocumentObject, "")))
        tools.Items.Add("New drawing", Nothing, Sub() RunCommand("New drawing", Sub() app.Documents.Add(Inventor.DocumentTypeEnum.kDrawingDocumentObject, "")))
        tools.Items.Add(New ToolStripSeparator())
        tools.Items.Add(New ToolStripLabel("Select:"))
        tools.Items.Add(pickList)
        tools.Items.Add("Refresh", Nothing, Sub() RefreshAll())
        AddHandler pickList.SelectedIndexChanged, Sub() SelectPicked()

        Dim split As New SplitContainer With {.Dock = DockStyle.Fill}
        AddHandler Shown, Sub() split.SplitterDistance = split.Width \ 2
        Dim hint As New Label With {.Dock = DockStyle.Top, .Text = "Model area: a click here is a model click (10 px = 1 cm, origin bottom left, y up)"}
        modelArea.Controls.Add(hint)
        split.Panel1.Controls.Add(modelArea)
        split.Panel2.Controls.Add(docText)
        AddHandler modelArea.MouseClick, AddressOf ModelClick
        AddHandler modelArea.Paint, AddressOf PaintModelArea

        Dim status As New StatusStrip()
        status.Items.Add(statusLabel)
        ' Fill goes first, so the docked bars around it are laid out before it.
        Controls.Add(split)
        Controls.Add(browserList)
        Controls.Add(ribbonBar)
        Controls.Add(tools)
        Controls.Add(status)

        AddHandler Inventor.Browser.UrlOpened, AddressOf UrlOpened
        For Each url In Inventor.Browser.Urls
            browserList.Items.Add("Browser: " & url)
        Next
        RefreshAll()
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        RemoveHandler Inventor.Browser.UrlOpened, AddressOf UrlOpened
        If addIn IsNot Nothing Then
            Try
                addIn.Deactivate()
            Catch ex As Exception
                ShowError("Deactivate", ex)
            End Try
        End If
        MyBase.OnFormClosing(e)
    End Sub

    Private Sub UrlOpened(url As String)
        browserList.Items.Add("Browser: " & url)
        browserList.TopIndex = browserList.Items.Count - 1
    End Sub

    ''' <summary>Runs a command; an exception is shown, not passed on. Refreshes afterwards.</summary>
    Private Sub RunCommand(name As String, action As Action)
        statusLabel.Text = "Running: " & name
        Try
            action()
            statusLabel.Text = "Done: " & name
        Catch ex As Exception
            statusLabel.Text = "Failed: " & name
            ShowError(name, ex)
        End Try
        RefreshAll()
    End Sub

    Private Sub RefreshAll()
        ' With no document open, or with an assembly active, the Part ribbon is shown; Inventor
        ' shows the ZeroDoc ribbon when no document is open, and the Assembly ribbon for an
        ' assembly.
        Dim ribbonName = If(app.ActiveDocument IsNot Nothing AndAlso app.ActiveDocumentType = Inventor.DocumentTypeEnum.kDrawingDocumentObject, "Drawing", "Part")
        ' Rebuilt only when the ribbon changes: the clicked button may still be inside its handler.
        If ribbonName <> shownRibbon Then BuildRibbon(ribbonName)
        docText.Text = DescribeDocument(app.ActiveDocument).Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf)
        docText.Select(0, 0)
        FillPickList()
        modelArea.Invalidate()
    End Sub

    ' ---- Ribbon: the add-in's tab, its panels and their buttons and popups in the order added ----

    Private Sub BuildRibbon(ribbonName As String)
        shownRibbon = ribbonName
        ribbonBar.SuspendLayout()
        ribbonBar.Controls.Clear()
        For Each tab As Inventor.RibbonTab In app.UserInterfaceManager.Ribbons(ribbonName).RibbonTabs
            ' Only the tab with this internal name is shown; any other tab on the ribbon,
            ' including one the add-in adds under another name, is skipped, while Inventor shows
            ' them all.
            If tab.InternalName <> "GALBEDOR_MenuPopupCmdBar" Then Continue For
            ribbonBar.Controls.Add(New Label With {.Text = ribbonName & " ribbon, tab:" & vbCrLf & tab.DisplayName, .AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Margin = New Padding(3, 14, 3, 3)})
            For Each panel As Inventor.RibbonPanel In tab.RibbonPanels
                ' Columns of up to four controls, as a ribbon panel shows them.
                Dim box As New GroupBox With {.Text = panel.DisplayName}
                Dim x = 6, row = 0, columnWidth = 0
                For Each control As Inventor.CommandControl In panel.CommandControls
                    If row = 4 Then x += columnWidth + 4 : row = 0 : columnWidth = 0
                    Dim button = MakeControl(control)
                    button.Bounds = New Rectangle(x, 18 + row * 26, button.PreferredSize.Width, 24)
                    columnWidth = Math.Max(columnWidth, button.Width)
                    box.Controls.Add(button)
                    row += 1
                Next
                box.Size = New Size(Math.Max(x + columnWidth + 6, TextRenderer.MeasureText(box.Text, box.Font).Width + 30), 18 + 4 * 26 + 6)
                ribbonBar.Controls.Add(box)
            Next
        Next
        If ribbonBar.Controls.Count = 0 Then ribbonBar.Controls.Add(New Label With {.Text = "(the add-in has no tab on the " & ribbonName & " ribbon)", .AutoSize = True})
        ribbonBar.ResumeLayout()
    End Sub

    Private Function MakeControl(control As Inventor.CommandControl) As Control
        Dim def = control.ButtonDefinition
        Dim button As New Button With {.AutoSize = True, .Text = def.DisplayName, .FlatStyle = FlatStyle.System}
        If control.ControlType = "Popup" Then
            button.Text &= " " & ChrW(&H25BE)
            Dim menu As New ContextMenuStrip()
            For Each child As Inventor.ButtonDefinition In control.Children
                Dim c = child
                menu.Items.Add(c.DisplayName, Nothing, Sub() Execute(c))
            Next
            AddHandler button.Click, Sub() menu.Show(button, New Point(0, button.Height))
        Else
            AddHandler button.Click, Sub() Execute(def)
        End If
        Return button
    End Function

    Private Sub Execute(def As Inventor.ButtonDefinition)
        RunCommand(def.DisplayName & " [" & def.InternalName & "]", Sub() def.Execute())
    End Sub

    ' ---- Model area and selection ----

    Private Sub ModelClick(sender As Object, e As MouseEventArgs)
        ' The model point comes from a fixed scale, not through a camera as in Inventor: a click
        ' at (250, 300) px in an area 500 px high gives (25.0, 20.0) cm, and z is always 0.
        Dim x = e.X / 10.0, y = (modelArea.ClientSize.Height - e.Y) / 10.0
        lastClick = New PointF(e.X, e.Y)
        modelArea.Invalidate()
        Dim events = app.CommandManager.ActiveInteractionEvents
        If events Is Nothing Then
            statusLabel.Text = String.Format("Model click at ({0:0.0}, {1:0.0}) cm: no command is waiting for one", x, y)
            Return
        End If
        statusLabel.Text = String.Format("Model click at ({0:0.0}, {1:0.0}) cm passed to the add-in", x, y)
        Try
            ' Every mouse button reaches the add-in as a left click, because RaiseClick always
            ' sends kLeftMouseButton, while Inventor reports the button actually pressed.
            events.MouseEvents.RaiseClick(app.TransientGeometry.CreatePoint(x, y, 0))
        Catch ex As Exception
            ShowError("Model click", ex)
        End Try
        RefreshAll()
    End Sub

    Private Sub PaintModelArea(sender As Object, e As PaintEventArgs)
        If lastClick.HasValue Then
            Dim p = lastClick.Value
            e.Graphics.DrawLine(Pens.Red, p.X - 6, p.Y, p.X + 6, p.Y)
            e.Graphics.DrawLine(Pens.Red, p.X, p.Y - 6, p.X, p.Y + 6)
        End If
    End Sub

    ''' <summary>The pickable objects of the active part: features, their faces, work planes.</summary>
    Private Sub FillPickList()
        filling = True
        pickList.Items.Clear()
        Dim doc As Object = app.ActiveDocument
        ' Only a part document fills the list, so nothing can be selected while a drawing is
        ' active, while Inventor allows selection in drawings too.
        If doc IsNot Nothing AndAlso doc.DocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
            For Each f In Items(doc.ComponentDefinition.Features)
                pickList.Items.Add(New Pick("Feature " & NameOf_(f), f))
                Dim faces = Items(Try_(Function() f.Faces))
                For n = 1 To faces.Count
                    pickList.Items.Add(New Pick("  Face " & n & " of " & NameOf_(f), faces(n - 1)))
                Next
            Next
            For Each wp In Items(doc.ComponentDefinition.WorkPlanes)
                pickList.Items.Add(New Pick("Work plane " & NameOf_(wp), wp))
            Next
        End If
        filling = False
    End Sub

    Private Sub SelectPicked()
        Dim pick = TryCast(pickList.SelectedItem, Pick)
        If filling OrElse pick Is Nothing OrElse app.ActiveDocument Is Nothing Then Return
        RunCommand("Select " & pick.Text, Sub()
                                              app.ActiveDocument.SelectSet.Clear()
                                              app.ActiveDocument.SelectSet.Select(pick.Obj)
                                          End Sub)
    End Sub

    Private Class Pick
        Public ReadOnly Text As String, Obj As Object
        Sub New(text As String, obj As Object)
            Me.Text = text : Me.Obj = obj
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ' ---- The active document as text (late bound: what the stand-in does not have is left out) ----

    Private Function DescribeDocument(doc As Object) As String
        If doc Is Nothing Then Return "No document open. Use New part / New drawing, or a button of the add-in."
        Dim sb As New StringBuilder()
        sb.AppendLine(CType(doc.DocumentType, Inventor.DocumentTypeEnum).ToString() & ": " & doc.DisplayName & "   (" & app.Documents.Count & " document(s) open)")
        Dim selected = Items(Try_(Function() doc.SelectSet))
        If selected.Count > 0 Then sb.AppendLine("Selected: " & String.Join(", ", selected.ConvertAll(AddressOf PickName)))
        AppendAttributes(sb, doc, "")
        ' The custom iProperties: the property set "Inventor User Defined Properties", by its internal name.
        For Each p In Items(Try_(Function() doc.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")))
            sb.AppendLine("iProperty " & NameOf_(p) & " = " & Format(Try_(Function() p.Value)))
        Next
        Dim parameters As New List(Of String)
        If doc.DocumentType = Inventor.DocumentTypeEnum.kPartDocumentObject Then
            Dim cd = doc.ComponentDefinition
            AppendSketches(sb, cd, parameters)
            For Each f In Items(Try_(Function() cd.Features))
                sb.AppendLine("Feature " & NameOf_(f) & " (" & TypeName(f) & ")" & Inputs(f))
                AppendAttributes(sb, f, "  ")
                For Each d In Items(Try_(Function() f.FeatureDimensions))
                    parameters.Add(Param(d.Parameter, NameOf_(f)))
                Next
            Next
            For Each wp In Items(Try_(Function() cd.WorkPlanes))
                AppendAttributes(sb, wp, "Work plane " & NameOf_(wp) & ": ")
            Next
        ElseIf doc.DocumentType = Inventor.DocumentTypeEnum.kDrawingDocumentObject Then
            For Each sheet In Items(Try_(Function() doc.Sheets))
                sb.AppendLine("Sheet " & NameOf_(sheet) & If(sheet Is Try_(Function() doc.ActiveSheet), " (active)", ""))
                AppendAttributes(sb, sheet, "  ")
                For Each table In Items(Try_(Function() sheet.CustomTables))
                    sb.AppendLine("  Table """ & Try_(Function() table.Title) & """ at " & Pt(Try_(Function() table.Position)))
                    Dim titles = Items(Try_(Function() table.Columns)).ConvertAll(Function(c) Format(Try_(Function() c.Title)))
                    sb.AppendLine("    [" & String.Join(" | ", titles) & "]")
                    For Each row In Items(Try_(Function() table.Rows))
                        sb.AppendLine("    " & String.Join(" | ", Items(row).ConvertAll(Function(cell) Format(Try_(Function() cell.Value)))))
                    Next
                Next
            Next
        End If
        For Each p In parameters
            sb.AppendLine(p)
        Next
        Return sb.ToString()
    End Function

    Private Sub AppendSketches(sb As StringBuilder, owner As Object, parameters As List(Of String))
        Dim sketches = Items(Try_(Function() owner.Sketches))
        sketches.AddRange(Items(Try_(Function() owner.Sketches3D)))
        For Each sk In sketches
            sb.AppendLine(TypeName(sk) & " " & NameOf_(sk) & If(Try_(Function() sk.PlanarEntity) Is Nothing, "", " on " & PickName(sk.PlanarEntity)))
            AppendAttributes(sb, sk, "  ")
            For Each kind In {"SketchLines", "SketchCircles", "SketchArcs", "SketchSplines", "SketchSplines3D", "SketchPoints"}
                Dim entities = Items(Try_(Function() CallByName(sk, kind, CallType.Get)))
                Dim limit = If(kind = "SketchPoints", 3, 10)
                For i = 0 To Math.Min(entities.Count, limit) - 1
                    sb.AppendLine("  " & DescribeEntity(entities(i)))
                Next
                If entities.Count > limit Then sb.AppendLine("  ... " & entities.Count & " " & kind & " in all")
            Next
            For Each d In Items(Try_(Function() sk.DimensionConstraints))
                parameters.Add(Param(d.Parameter, NameOf_(sk)))
            Next
        Next
    End Sub

    Private Function DescribeEntity(e As Object) As String
        Dim kind = TypeName(e)
        Select Case kind
            Case "SketchLine"
                Return kind & " " & Pt(e.StartSketchPoint) & " - " & Pt(e.EndSketchPoint) & If(Try_(Function() e.Construction), " construction", "")
            Case "SketchCircle"
                Return kind & " center " & Pt(e.CenterSketchPoint) & " r " & Format(e.Radius)
            Case "SketchArc"
                Return kind & " center " & Pt(e.CenterSketchPoint) & " from " & Pt(e.StartSketchPoint) & " to " & Pt(e.EndSketchPoint)
            Case "SketchSpline", "SketchSpline3D"
                Dim n As Integer = e.FitPointCount
                Dim pts As New List(Of String)
                For i = 1 To Math.Min(n, 3)
                    Dim k = i
                    pts.Add(Pt(Try_(Function() e.Item(k))))
                Next
                Return kind & ", " & n & " fit points: " & String.Join(" ", pts) & If(n > 3, " ... " & Pt(Try_(Function() e.Item(n))), "")
            Case Else
                Return kind & " " & Pt(e)
        End Select
    End Function

    ''' <summary>A feature's inputs: its public properties, each shortened to a value or a name.</summary>
    Private Function Inputs(f As Object) As String
        Dim parts As New List(Of String)
        For Each p In f.GetType().GetProperties()
            If p.GetIndexParameters().Length > 0 OrElse {"Name", "AttributeSets", "FeatureDimensions"}.Contains(p.Name) Then Continue For
            Dim v = Try_(Function() p.GetValue(f, Nothing))
            If v IsNot Nothing Then parts.Add(p.Name & "=" & Brief(v))
        Next
        For Each d In Items(Try_(Function() f.FeatureDimensions))
            parts.Add(Format(Try_(Function() d.Parameter.Name)) & "=" & Format(Try_(Function() d.Parameter.Value)))
        Next
        Return If(parts.Count = 0, "", ": " & String.Join(", ", parts))
    End Function

    Private Function Brief(v As Object) As String
        If TypeOf v Is String OrElse v.GetType().IsPrimitive OrElse v.GetType().IsEnum Then Return Format(v)
        Select Case TypeName(v)
            Case "Profile", "Profile3D"
                Return "profile of " & NameOf_(v.Parent) & If(TypeOf v Is IEnumerable, " (" & Items(v).Count & " curves)", "")
            Case "SketchLine"
                Return DescribeEntity(v)
            Case "Faces", "Edges"
                Return Items(v).Count & " " & TypeName(v).ToLower()
            Case "LoftDefinition"
                Return "sections " & Brief(v.Sections) & ", rails " & Brief(v.LoftRails)
        End Select
        If TypeOf v Is IEnumerable Then Return "(" & String.Join("; ", Items(v).ConvertAll(AddressOf Brief)) & ")"
        Return PickName(v)
    End Function

    Private Function Param(p As Object, owner As String) As String
        Return "Parameter " & NameOf_(p) & " = " & Format(Try_(Function() p.Value)) & If(owner = "", "", "  (" & owner & ")")
    End Function

    Private Sub AppendAttributes(sb As StringBuilder, owner As Object, prefix As String)
        For Each aset In Items(Try_(Function() owner.AttributeSets))
            Dim attrs = Items(aset).ConvertAll(Function(a) NameOf_(a) & "[" & Len(CStr(Try_(Function() a.Value.ToString()))) & "]")
            sb.AppendLine(prefix & "AttributeSet " & NameOf_(aset) & ": " & String.Join(", ", attrs))
        Next
    End Sub

    ''' <summary>The name of an object, as in the Select list where it is there.</summary>
    Private Function PickName(o As Object) As String
        For Each p As Pick In pickList.Items
            If p.Obj Is o Then Return p.Text.Trim()
        Next
        Return NameOf_(o)
    End Function

    ' ---- Small late-bound helpers ----

    Private Shared Function Items(collection As Object) As List(Of Object)
        Dim list As New List(Of Object)
        If TypeOf collection Is IEnumerable AndAlso Not TypeOf collection Is String Then
            For Each o In CType(collection, IEnumerable)
                list.Add(o)
            Next
        End If
        Return list
    End Function

    Private Shared Function Try_(f As Func(Of Object)) As Object
        Try
            Return f()
        Catch
            Return Nothing
        End Try
    End Function

    Private Shared Function NameOf_(o As Object) As String
        Dim n = Try_(Function() o.Name)
        Return If(n Is Nothing, TypeName(o), CStr(n))
    End Function

    ''' <summary>A point as (x, y) or (x, y, z) in cm; a sketch point through its Geometry.</summary>
    Private Shared Function Pt(p As Object) As String
        If p Is Nothing Then Return "?"
        Dim g = Try_(Function() p.Geometry)
        If g IsNot Nothing Then p = g
        Dim z = If(TypeOf p Is Inventor.Point2d, Nothing, Try_(Function() p.Z))
        Return "(" & Format(Try_(Function() p.X)) & ", " & Format(Try_(Function() p.Y)) & If(z Is Nothing, "", ", " & Format(z)) & ")"
    End Function

    Private Shared Function Format(v As Object) As String
        If v Is Nothing Then Return "?"
        If TypeOf v Is Double OrElse TypeOf v Is Single Then Return CDbl(v).ToString("0.###", Globalization.CultureInfo.InvariantCulture)
        Dim s = v.ToString().Replace(vbCr, " ").Replace(vbLf, " ")
        Return If(s.Length > 60, s.Substring(0, 57) & "...", s)
    End Function
End Class
