' Part of the in-memory stand-in for the Inventor API (see Application.vb): documents, selection,
' attributes, iProperties and reference keys.

Namespace Inventor

    Public Class Documents
        Inherits InvCollection(Of Document)

        Private ReadOnly mApp As Application
        Private mParts, mDrawings As Integer

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        ''' <summary>A new part or drawing; a visible one becomes the active document.</summary>
        Public Function Add(DocumentType As DocumentTypeEnum, Optional TemplateFileName As String = "",
                            Optional CreateVisible As Boolean = True) As Document
            Dim doc As Document
            If DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then
                mDrawings += 1
                doc = New DrawingDocument(mApp, "Drawing" & mDrawings)
            Else
                mParts += 1
                doc = New PartDocument(mApp, "Part" & mParts)
            End If
            ' TemplateFileName is ignored in this stub, while Inventor builds the new document
            ' from that template file.
            AddItem(doc)
            If CreateVisible Then mApp.mActiveDocument = doc : mApp.mEditObject = Nothing
            Return doc
        End Function
    End Class

    Public Class Document
        Friend ReadOnly App As Application
        Friend ReadOnly AllAttributeSets As New List(Of AttributeSets)
        Private ReadOnly mCounters As New Dictionary(Of String, Integer)
        Private mParameterCount As Integer
        Protected mComponentDefinition As ComponentDefinition
        Protected mStylesManager As DrawingStylesManager

        Friend Sub New(app As Application, type As DocumentTypeEnum, displayName As String)
            Me.App = app
            DocumentType = type
            Me.DisplayName = displayName
            AttributeManager = New AttributeManager(Me)
            ReferenceKeyManager = New ReferenceKeyManager
        End Sub

        Public ReadOnly Property DocumentType As DocumentTypeEnum
        ''' <summary>Part1, Part2, Drawing1, ...</summary>
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property SelectSet As New SelectSet
        Public ReadOnly Property AttributeManager As AttributeManager
        Public ReadOnly Property PropertySets As New PropertySets
        Public ReadOnly Property ReferenceKeyManager As ReferenceKeyManager

        Public ReadOnly Property ComponentDefinition As ComponentDefinition
            Get
                Return mComponentDefinition
            End Get
        End Property

        ''' <summary>The drawing's styles (Nothing for a part).</summary>
        Public ReadOnly Property StylesManager As DrawingStylesManager
            Get
                Return mStylesManager
            End Get
        End Property

        ''' <summary>Next unique name with this prefix: Sketch1, Sketch2, Extrusion1, ...</summary>
        Friend Function NewName(prefix As String) As String
            Dim n As Integer
            mCounters.TryGetValue(prefix, n)
            mCounters(prefix) = n + 1
            Return prefix & (n + 1)
        End Function

        ''' <summary>A new parameter with the next default name d0, d1, ...</summary>
        Friend Function NewParameter(value As Double) As Parameter
            mParameterCount += 1
            Return New Parameter("d" & (mParameterCount - 1), value)
        End Function
    End Class

    Public Class PartDocument
        Inherits Document

        Friend Sub New(app As Application, displayName As String)
            MyBase.New(app, DocumentTypeEnum.kPartDocumentObject, displayName)
            mComponentDefinition = New PartComponentDefinition(Me)
        End Sub

        Public Shadows ReadOnly Property ComponentDefinition As PartComponentDefinition
            Get
                Return DirectCast(mComponentDefinition, PartComponentDefinition)
            End Get
        End Property
    End Class

    Public Class DrawingDocument
        Inherits Document

        Friend Sub New(app As Application, displayName As String)
            MyBase.New(app, DocumentTypeEnum.kDrawingDocumentObject, displayName)
            mStylesManager = New DrawingStylesManager
            Sheets.Items.Add(New Sheet(Me, "Sheet:1"))
        End Sub

        Public ReadOnly Property Sheets As New Sheets

        Public ReadOnly Property ActiveSheet As Sheet
            Get
                ' This stub always returns the first sheet, unlike Inventor, which returns
                ' whichever sheet is active.
                Return Sheets(1)
            End Get
        End Property
    End Class

    Public Class SelectSet
        Inherits InvCollection(Of Object)

        Public Sub [Select](Entity As Object)
            If Not Items.Contains(Entity) Then Items.Add(Entity)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

    Public Class AttributeManager
        Private ReadOnly mDoc As Document

        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub

        ''' <summary>Every attribute set of that name on any object of the document.</summary>
        Public Function FindAttributeSets(Optional AttributeSetName As String = "*") As AttributeSetsEnumerator
            Dim result As New AttributeSetsEnumerator
            For Each sets In mDoc.AllAttributeSets
                For Each s As AttributeSet In sets.Items
                    If AttributeSetName = "*" OrElse s.Name = AttributeSetName Then result.Items.Add(s)
                Next
            Next
            Return result
        End Function

        ''' <summary>Drops the attribute sets that hold no attribute.</summary>
        Public Sub PurgeAttributeSets(Optional AttributeSetName As String = "*")
            For Each sets In mDoc.AllAttributeSets
                sets.Items.RemoveAll(Function(s) s.Count = 0 AndAlso (AttributeSetName = "*" OrElse s.Name = AttributeSetName))
            Next
        End Sub
    End Class

    ''' <summary>The attribute sets of one object (feature, sketch, sheet).</summary>
    Public Class AttributeSets
        Inherits InvCollection(Of AttributeSet)

        Friend Sub New(doc As Document, parent As Object)
            Me.Parent = parent
            doc.AllAttributeSets.Add(Me)
        End Sub

        Public ReadOnly Property Parent As Object

        Friend Overrides Function KeyOf(x As AttributeSet) As String
            Return x.Name
        End Function

        Public Function NameIsUsed(AttributeSetName As String) As Boolean
            Return Items.Exists(Function(s) s.Name = AttributeSetName)
        End Function

        Public Function Add(AttributeSetName As String, Optional CopyWithOwner As Boolean = False) As AttributeSet
            ' CopyWithOwner is ignored in this stub, while Inventor uses it to decide whether the
            ' set is copied along with its owner.
            If NameIsUsed(AttributeSetName) Then Throw New ArgumentException("Attribute set '" & AttributeSetName & "' exists.")
            Return AddItem(New AttributeSet(Me, AttributeSetName))
        End Function
    End Class

    Public Class AttributeSet
        Inherits InvCollection(Of Attribute)

        Private ReadOnly mSets As AttributeSets

        Friend Sub New(sets As AttributeSets, name As String)
            mSets = sets
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        Friend Overrides Function KeyOf(x As Attribute) As String
            Return x.Name
        End Function

        ''' <summary>Item(name) of an absent attribute gives Nothing.</summary>
        Friend Overrides Function NotFound(name As String) As Attribute
            Return Nothing
        End Function

        Public Function NameIsUsed(AttributeName As String) As Boolean
            Return Items.Exists(Function(a) a.Name = AttributeName)
        End Function

        Public Function Add(AttributeName As String, ValueType As ValueTypeEnum, Value As Object) As Attribute
            If NameIsUsed(AttributeName) Then Throw New ArgumentException("Attribute '" & AttributeName & "' exists.")
            Return AddItem(New Attribute(AttributeName, ValueType, Value))
        End Function

        Public Sub Delete()
            mSets.Items.Remove(Me)
        End Sub
    End Class

    Public Class Attribute
        Friend Sub New(name As String, valueType As ValueTypeEnum, value As Object)
            Me.Name = name
            Me.ValueType = valueType
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property ValueType As ValueTypeEnum
        Public Property Value As Object
    End Class

    Public Class AttributeSetsEnumerator
        Inherits InvCollection(Of AttributeSet)
    End Class

    Public Class PropertySets
        Inherits InvCollection(Of PropertySet)

        Friend Sub New()
            ' Only the user-defined set exists in this stub, while an Inventor document also has
            ' other property sets, such as Design Tracking Properties.
            Items.Add(New PropertySet("Inventor User Defined Properties", "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"))
        End Sub

        Friend Overrides Function KeyOf(x As PropertySet) As String
            Return x.InternalName
        End Function
    End Class

    Public Class PropertySet
        Inherits InvCollection(Of [Property])

        Friend Sub New(name As String, internalName As String)
            Me.Name = name
            Me.InternalName = internalName
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property InternalName As String

        Friend Overrides Function KeyOf(x As [Property]) As String
            Return x.Name
        End Function

        Public Function Add(PropValue As Object, Optional Name As String = "", Optional PropId As Object = Nothing) As [Property]
            If Items.Exists(Function(p) p.Name = Name) Then Throw New ArgumentException("Property '" & Name & "' exists.")
            ' PropId is ignored in this stub, while Inventor uses it as the new property's id.
            Return AddItem(New [Property](Name, PropValue))
        End Function
    End Class

    Public Class [Property]
        Friend Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>Keys are 4 bytes, one number per object of the document; their string is the hex text.</summary>
    Public Class ReferenceKeyManager
        Private ReadOnly mIds As New Dictionary(Of Object, Integer)
        Private ReadOnly mObjects As New Dictionary(Of Integer, Object)
        Private mContexts As Integer

        Public Function CreateKeyContext() As Integer
            mContexts += 1
            Return mContexts
        End Function

        Public Function KeyToString(ReferenceKey As Byte()) As String
            Return BitConverter.ToString(ReferenceKey).Replace("-", "")
        End Function

        Public Sub StringToKey(ReferenceKeyString As String, ByRef ReferenceKey As Byte())
            Dim b(ReferenceKeyString.Length \ 2 - 1) As Byte
            For i = 0 To b.Length - 1
                b(i) = Convert.ToByte(ReferenceKeyString.Substring(2 * i, 2), 16)
            Next
            ReferenceKey = b
        End Sub

        Public Function BindKeyToObject(ReferenceKey As Byte(), Optional KeyContext As Integer = 0,
                                        Optional ByRef MatchType As Object = Nothing) As Object
            Dim o As Object = Nothing
            ' KeyContext and MatchType are ignored in this stub, and the key is read only as its
            ' first four bytes. Inventor binds the key through the given key context and reports
            ' the match type.
            If Not mObjects.TryGetValue(BitConverter.ToInt32(ReferenceKey, 0), o) Then Throw New ArgumentException("Unknown reference key.")
            Return o
        End Function

        ''' <summary>The key of an object (GetReferenceKey), the same every time it is asked.</summary>
        Friend Function KeyFor(obj As Object) As Byte()
            Dim id As Integer
            If Not mIds.TryGetValue(obj, id) Then
                id = mIds.Count + 1
                mIds(obj) = id
                mObjects(id) = obj
            End If
            Return BitConverter.GetBytes(id)
        End Function
    End Class

End Namespace
