' This is a stand-in for the Inventor API, in memory, no solid modelling or rendering.
' It declares only the types and members the add-in in src/ calls (plus a few members the host and
' the tests use, each marked "Host/test member"). Each member does the plain thing: collections keep
' what is added, Add methods return objects that keep their inputs.

Namespace Inventor

    Public Class Application
        Private ReadOnly mDocuments As Documents
        Private ReadOnly mSoftwareVersion As New SoftwareVersion
        Private ReadOnly mUserInterfaceManager As New UserInterfaceManager
        Private ReadOnly mCommandManager As New CommandManager
        Private ReadOnly mTransientObjects As New TransientObjects
        Private ReadOnly mTransientGeometry As New TransientGeometry
        Private ReadOnly mActiveView As New View
        Friend mActiveDocument As Document
        Friend mEditObject As Object

        Public Sub New()
            StandInPatches.Apply()
            mDocuments = New Documents(Me)
        End Sub

        Public ReadOnly Property SoftwareVersion As SoftwareVersion
            Get
                Return mSoftwareVersion
            End Get
        End Property

        Public ReadOnly Property UserInterfaceManager As UserInterfaceManager
            Get
                Return mUserInterfaceManager
            End Get
        End Property

        Public ReadOnly Property CommandManager As CommandManager
            Get
                Return mCommandManager
            End Get
        End Property

        Public ReadOnly Property TransientObjects As TransientObjects
            Get
                Return mTransientObjects
            End Get
        End Property

        Public ReadOnly Property TransientGeometry As TransientGeometry
            Get
                Return mTransientGeometry
            End Get
        End Property

        Public Property Visible As Boolean = True

        Public ReadOnly Property Documents As Documents
            Get
                Return mDocuments
            End Get
        End Property

        ''' <summary>The document made active last by Documents.Add; Nothing when there is none.</summary>
        Public ReadOnly Property ActiveDocument As Document
            Get
                Return mActiveDocument
            End Get
        End Property

        Public ReadOnly Property ActiveDocumentType As DocumentTypeEnum
            Get
                If mActiveDocument Is Nothing Then Return DocumentTypeEnum.kUnknownDocumentObject
                Return mActiveDocument.DocumentType
            End Get
        End Property

        ''' <summary>The sketch in edit (PlanarSketch.Edit until ExitEdit), otherwise the active document.</summary>
        Public ReadOnly Property ActiveEditObject As Object
            Get
                If mEditObject IsNot Nothing Then Return mEditObject
                Return mActiveDocument
            End Get
        End Property

        Public ReadOnly Property ActiveView As View
            Get
                Return mActiveView
            End Get
        End Property

        Public Function GetTemplateFile(DocumentType As DocumentTypeEnum,
                                        Optional SystemOfMeasure As SystemOfMeasureEnum = SystemOfMeasureEnum.kDefaultSystemOfMeasure,
                                        Optional DraftingStandard As DraftingStandardEnum = DraftingStandardEnum.kDefault_DraftingStandard,
                                        Optional ModelingUnits As Object = Nothing) As String
            If DocumentType = DocumentTypeEnum.kDrawingDocumentObject Then Return "Standard.idw"
            Return "Standard.ipt"
        End Function
    End Class

    Public Class SoftwareVersion
        ''' <summary>Host/test member: settable, 18 unless the caller sets another.</summary>
        Public Property Major As Integer = 18
    End Class

    Public Class ApplicationAddInSite
        Private ReadOnly mApplication As Application

        ''' <summary>Host/test member: the host passes its Application.</summary>
        Public Sub New(app As Application)
            mApplication = app
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return mApplication
            End Get
        End Property
    End Class

    Public Interface ApplicationAddInServer
        Sub Activate(AddInSiteObject As ApplicationAddInSite, FirstTime As Boolean)
        Sub Deactivate()
        ReadOnly Property Automation As Object
        Sub ExecuteCommand(CommandID As Integer)
    End Interface

    ''' <summary>Picture handed to AddButtonDefinition (the add-in may pass Nothing).</summary>
    Public Interface IPictureDisp
    End Interface

End Namespace
