' Part of the in-memory stand-in for the Inventor API (see Application.vb): drawing sheets, custom
' tables (title, cells, column widths, row heights, text styles) and text styles.

Namespace Inventor

    Public Class Sheets
        Inherits InvCollection(Of Sheet)
    End Class

    Public Class Sheet
        Friend ReadOnly Doc As Document

        Friend Sub New(doc As DrawingDocument, name As String)
            Me.Doc = doc
            Me.Name = name
            AttributeSets = New AttributeSets(doc, Me)
            CustomTables = New CustomTables(doc)
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property AttributeSets As AttributeSets
        Public ReadOnly Property CustomTables As CustomTables
    End Class

    Public Class CustomTables
        Inherits InvCollection(Of CustomTable)

        Private ReadOnly mDoc As DrawingDocument

        Friend Sub New(doc As DrawingDocument)
            mDoc = doc
        End Sub

        ''' <summary>Contents are given row by row; widths and heights in cm. The text styles start as the drawing's first style.</summary>
        Public Function Add(Title As String, PlacementPoint As Point2d, NumberOfColumns As Integer, NumberOfRows As Integer,
                            ColumnTitles As Object, Optional Contents As Object = Nothing, Optional ColumnWidths As Object = Nothing,
                            Optional RowHeights As Object = Nothing, Optional MoreOptions As Object = Nothing) As CustomTable
            Dim t As New CustomTable(Title, PlacementPoint, mDoc.StylesManager.TextStyles(1))
            For c = 0 To NumberOfColumns - 1
                Dim col As New Column(t) With {.Title = CStr(ColumnTitles(c))}
                If ColumnWidths IsNot Nothing Then col.Width = CDbl(ColumnWidths(c))
                t.Columns.Items.Add(col)
            Next
            For r = 0 To NumberOfRows - 1
                Dim row As New Row
                If RowHeights IsNot Nothing Then row.Height = CDbl(RowHeights(r))
                For c = 0 To NumberOfColumns - 1
                    row.Items.Add(New Cell With {.Value = If(Contents Is Nothing, "", CStr(Contents(r * NumberOfColumns + c)))})
                Next
                t.Rows.Items.Add(row)
            Next
            Return AddItem(t)
        End Function

        Public Function CreateTableFormat() As TableFormat
            Return New TableFormat
        End Function
    End Class

    Public Class CustomTable
        Friend Sub New(title As String, position As Point2d, style As TextStyle)
            Me.Title = title
            Me.Position = New Point2d(position.X, position.Y)
            TitleTextStyle = style
            ColumnHeaderTextStyle = style
            DataTextStyle = style
        End Sub

        Public Property Title As String
        Public ReadOnly Property Position As Point2d
        Public Property ShowTitle As Boolean = True
        Public Property OverrideFormat As TableFormat
        Public Property TitleTextStyle As TextStyle
        Public Property ColumnHeaderTextStyle As TextStyle
        Public Property DataTextStyle As TextStyle
        Public Property HeadingPlacement As HeadingPlacementEnum = HeadingPlacementEnum.kHeadingAtTop
        Public ReadOnly Property Columns As New Columns
        ''' <summary>Rows(r)(c).Value is the text of a cell.</summary>
        Public ReadOnly Property Rows As New Rows
    End Class

    Public Class Columns
        Inherits InvCollection(Of Column)
    End Class

    Public Class Column
        Private ReadOnly mTable As CustomTable

        Friend Sub New(table As CustomTable)
            mTable = table
        End Sub

        Public Property Title As String
        ''' <summary>cm</summary>
        Public Property Width As Double
        Public Property ValueHorizontalJustification As HorizontalTextAlignmentEnum
        Public Property TitleHorizontalJustification As HorizontalTextAlignmentEnum

        ''' <summary>Removes the column and its cells.</summary>
        Public Sub Delete()
            Dim i = mTable.Columns.Items.IndexOf(Me)
            If i < 0 Then Return
            mTable.Columns.Items.RemoveAt(i)
            For Each r As Row In mTable.Rows.Items
                r.Items.RemoveAt(i)
            Next
        End Sub
    End Class

    Public Class Rows
        Inherits InvCollection(Of Row)
    End Class

    ''' <summary>The cells of a row, Item from 1.</summary>
    Public Class Row
        Inherits InvCollection(Of Cell)

        ''' <summary>cm</summary>
        Public Property Height As Double
    End Class

    Public Class Cell
        Public Property Value As String
    End Class

    Public Class TableFormat
        Public Property InsideLineColor As Color
        Public Property OutsideLineColor As Color
        Public Property InsideLineWeight As Double
        Public Property OutsideLineWeight As Double
    End Class

    Public Class DrawingStylesManager
        Public ReadOnly Property TextStyles As New TextStylesEnumerator
    End Class

    ''' <summary>The drawing's text styles; a new drawing has one, "Default".</summary>
    Public Class TextStylesEnumerator
        Inherits InvCollection(Of TextStyle)

        Friend Sub New()
            Items.Add(New TextStyle(Me, "Default") With {.Font = "Arial", .FontSize = 0.35})
        End Sub

        Friend Overrides Function KeyOf(x As TextStyle) As String
            Return x.Name
        End Function
    End Class

    Public Class TextStyle
        Private ReadOnly mStyles As TextStylesEnumerator

        Friend Sub New(styles As TextStylesEnumerator, name As String)
            mStyles = styles
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        ''' <summary>cm</summary>
        Public Property FontSize As Double
        Public Property Color As Color
        Public Property Font As String

        ''' <summary>A new style of the drawing with this style's settings and the given name.</summary>
        Public Function Copy(Name As String) As TextStyle
            If mStyles.Items.Exists(Function(s) s.Name = Name) Then Throw New ArgumentException("Text style '" & Name & "' exists.")
            Dim t As New TextStyle(mStyles, Name) With {.Bold = Bold, .Italic = Italic, .Underline = Underline,
                                                        .FontSize = FontSize, .Color = Color, .Font = Font}
            mStyles.Items.Add(t)
            Return t
        End Function
    End Class

    Public Class TextBox
        Friend Sub New(parent As Sketch, formattedText As String)
            Me.Parent = parent
            Me.FormattedText = formattedText
        End Sub

        Public ReadOnly Property Parent As Sketch
        Public Property FormattedText As String
        ''' <summary>
        ''' FittedTextHeight is fixed at 0.35 in this stub whatever the text or style, while
        ''' Inventor measures it from the text box's formatted text.
        ''' </summary>
        Public ReadOnly Property FittedTextHeight As Double = 0.35

        Public Sub GetReferenceKey(ByRef ReferenceKey As Byte(), Optional KeyContext As Integer = 0)
            ReferenceKey = Parent.Doc.ReferenceKeyManager.KeyFor(Me)
        End Sub
    End Class

End Namespace
