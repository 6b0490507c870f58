' Reuses or creates an Inventor text style named after a font ID, then sets its bold, italic,
' underline, size, colour and typeface from the XML font node whose id matches that ID. Repeat
' calls with one ID update the same style.
Option Strict Off
Option Explicit On

Imports Inventor
Imports System.Xml


Partial Module INV

    Public Function getTextStyle(ByRef oCustomTable As Inventor.CustomTable, ByRef oTextStyles As Inventor.TextStylesEnumerator, ByRef fontID As Integer, ByRef fontTypeList As List(Of XmlNode)) As Inventor.TextStyle

        Dim oTextStyle As Inventor.TextStyle = Nothing
        Dim oFontType As XmlNode = Nothing
        Dim tmpSize As Double
        Dim bFoundStyle As Boolean = False


        ' The loop does not stop at a match, so if several styles share the name, the last one
        ' wins.
        For i As Integer = 1 To oTextStyles.Count
            If oTextStyles.Item(i).Name.Equals("GWJ_FontID" & fontID) Then
                oTextStyle = oTextStyles.Item(i)
                bFoundStyle = True
            End If

        Next
        If bFoundStyle = False Then
            ' The copy starts from the table's title style, so any property not set below keeps
            ' that style's value.
            oTextStyle = oCustomTable.TitleTextStyle.Copy("GWJ_FontID" & fontID)
        End If
        ' Takes the first node whose id attribute converts to fontID.
        For Each xmlFont As XmlNode In fontTypeList
            If Convert.ToInt32(xmlFont.Attributes.GetNamedItem("id").Value) = fontID Then
                oFontType = xmlFont
                Exit For
            End If
        Next

        ' Val reads the leading number, so a size of "25" gives 2.5, and a zero or non-numeric
        ' size falls back to 0.3.
        tmpSize = Val(oFontType.Attributes.GetNamedItem("size").Value) / 10
        If tmpSize = 0 Then
            tmpSize = 0.3
        End If

        oTextStyle.Bold = CBool(oFontType.Attributes.GetNamedItem("bold").Value)
        oTextStyle.Italic = CBool(oFontType.Attributes.GetNamedItem("italic").Value)
        oTextStyle.Underline = CBool(oFontType.Attributes.GetNamedItem("underlined").Value)
        oTextStyle.FontSize = tmpSize
        oTextStyle.Color = InvApp.TransientObjects.CreateColor(Convert.ToInt32(oFontType.Attributes.GetNamedItem("red").Value), Convert.ToInt32(oFontType.Attributes.GetNamedItem("green").Value), Convert.ToInt32(oFontType.Attributes.GetNamedItem("blue").Value), 1)
        oTextStyle.Font = oFontType.Attributes.GetNamedItem("name").Value

        Return oTextStyle
    End Function


End Module
