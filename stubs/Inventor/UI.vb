' Part of the in-memory stand-in for the Inventor API (see Application.vb): user interface, commands,
' interaction events and the view (which draws nothing).

Namespace Inventor

    Public Class UserInterfaceManager
        Private ReadOnly mEnvironments As New Environments
        Private ReadOnly mRibbons As New Ribbons

        Public ReadOnly Property Environments As Environments
            Get
                Return mEnvironments
            End Get
        End Property

        Public ReadOnly Property Ribbons As Ribbons
            Get
                Return mRibbons
            End Get
        End Property
    End Class

    Public Class Environments
        Inherits InvCollection(Of Environment)

        Friend Sub New()
            AddItem(New Environment("PMxPartEnvironment"))
            AddItem(New Environment("DLxDrawingEnvironment"))
        End Sub

        Friend Overrides Function KeyOf(x As Environment) As String
            Return x.InternalName
        End Function
    End Class

    Public Class Environment
        Friend Sub New(internalName As String)
            Me.InternalName = internalName
        End Sub

        Public ReadOnly Property InternalName As String
        Public Property AdditionalVisibleRibbonTabs As String() = New String() {}
    End Class

    Public Class Ribbons
        Inherits InvCollection(Of Ribbon)

        Friend Sub New()
            For Each n In {"ZeroDoc", "Part", "Assembly", "Drawing"}
                AddItem(New Ribbon(n))
            Next
        End Sub

        Friend Overrides Function KeyOf(x As Ribbon) As String
            Return x.InternalName
        End Function
    End Class

    Public Class Ribbon
        Friend Sub New(internalName As String)
            Me.InternalName = internalName
            RibbonTabs = New RibbonTabs(Me)
        End Sub

        Public ReadOnly Property InternalName As String
        Public ReadOnly Property RibbonTabs As RibbonTabs
    End Class

    Public Class RibbonTabs
        Inherits InvCollection(Of RibbonTab)

        Private ReadOnly mRibbon As Ribbon

        Friend Sub New(ribbon As Ribbon)
            mRibbon = ribbon
        End Sub

        Friend Overrides Function KeyOf(x As RibbonTab) As String
            Return x.InternalName
        End Function

        ''' <summary>
        ''' TargetTab and InsertBeforeTargetTab are ignored, so a new tab always goes last, while
        ''' Inventor places it next to the named target tab; ClientId and Contextual are ignored as
        ''' well.
        ''' </summary>
        Public Function Add(DisplayName As String, InternalName As String, ClientId As String,
                            Optional TargetTab As String = "", Optional InsertBeforeTargetTab As Boolean = False,
                            Optional Contextual As Boolean = False) As RibbonTab
            If Items.Exists(Function(t) t.InternalName = InternalName) Then
                Throw New ArgumentException("A ribbon tab named '" & InternalName & "' already exists.")
            End If
            Return AddItem(New RibbonTab(Me, DisplayName, InternalName))
        End Function
    End Class

    Public Class RibbonTab
        Private ReadOnly mTabs As RibbonTabs

        Friend Sub New(tabs As RibbonTabs, displayName As String, internalName As String)
            mTabs = tabs
            Me.DisplayName = displayName
            Me.InternalName = internalName
        End Sub

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property InternalName As String
        Public ReadOnly Property RibbonPanels As New RibbonPanels
        Public Property Visible As Boolean = True
        Public Property Active As Boolean

        ''' <summary>Removes the tab from its ribbon.</summary>
        Public Sub Delete()
            mTabs.Items.Remove(Me)
        End Sub
    End Class

    Public Class RibbonPanels
        Inherits InvCollection(Of RibbonPanel)

        Friend Overrides Function KeyOf(x As RibbonPanel) As String
            Return x.InternalName
        End Function

        ''' <summary>
        ''' TargetPanel and InsertBeforeTargetPanel are ignored, so a new panel always goes last,
        ''' while Inventor places it next to the named target panel.
        ''' </summary>
        Public Function Add(DisplayName As String, InternalName As String, ClientId As String,
                            Optional TargetPanel As String = "", Optional InsertBeforeTargetPanel As Boolean = False) As RibbonPanel
            Return AddItem(New RibbonPanel(DisplayName, InternalName))
        End Function
    End Class

    Public Class RibbonPanel
        Friend Sub New(displayName As String, internalName As String)
            Me.DisplayName = displayName
            Me.InternalName = internalName
        End Sub

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property InternalName As String
        Public ReadOnly Property CommandControls As New CommandControls
    End Class

    ''' <summary>The controls of a panel, in the order added.</summary>
    Public Class CommandControls
        Inherits InvCollection(Of CommandControl)

        ''' <summary>
        ''' UseLargeIcon, ShowText and the target control are ignored, so the button always goes
        ''' last and keeps no icon or text setting, while Inventor honours them.
        ''' </summary>
        Public Function AddButton(ButtonDefinition As ButtonDefinition, Optional UseLargeIcon As Boolean = False,
                                  Optional ShowText As Boolean = True, Optional TargetControlInternalName As String = "",
                                  Optional InsertBeforeTargetControl As Boolean = False) As CommandControl
            If ButtonDefinition Is Nothing Then Throw New ArgumentNullException(NameOf(ButtonDefinition))
            Return AddItem(New CommandControl("Button", ButtonDefinition, New List(Of ButtonDefinition)))
        End Function

        ''' <summary>Keeps a copy of the collection's buttons: the caller clears and refills it.</summary>
        Public Function AddPopup(ButtonDefinition As ButtonDefinition, ButtonDefinitions As ObjectCollection,
                                 Optional UseLargeIcon As Boolean = False, Optional ShowText As Boolean = True,
                                 Optional TargetControlInternalName As String = "",
                                 Optional InsertBeforeTargetControl As Boolean = False) As CommandControl
            If ButtonDefinition Is Nothing Then Throw New ArgumentNullException(NameOf(ButtonDefinition))
            Dim children As New List(Of ButtonDefinition)
            For Each b In ButtonDefinitions
                If TypeOf b Is ButtonDefinition Then children.Add(b)
            Next
            Return AddItem(New CommandControl("Popup", ButtonDefinition, children))
        End Function
    End Class

    Public Class CommandControl
        Friend Sub New(controlType As String, definition As ButtonDefinition, children As List(Of ButtonDefinition))
            Me.ControlType = controlType
            ButtonDefinition = definition
            Me.Children = children
        End Sub

        ''' <summary>Host/test member: "Button" or "Popup".</summary>
        Public ReadOnly Property ControlType As String
        ''' <summary>Host/test member: the button, or the popup's header.</summary>
        Public ReadOnly Property ButtonDefinition As ButtonDefinition
        ''' <summary>Host/test member: a popup's buttons as passed to AddPopup (empty for a button).</summary>
        Public ReadOnly Property Children As List(Of ButtonDefinition)
    End Class

    Public Class CommandManager
        Private ReadOnly mControlDefinitions As New ControlDefinitions

        Public ReadOnly Property ControlDefinitions As ControlDefinitions
            Get
                Return mControlDefinitions
            End Get
        End Property

        Public Function CreateInteractionEvents() As InteractionEvents
            Return New InteractionEvents(Me)
        End Function

        ''' <summary>Host/test member: the started InteractionEvents, Nothing after Stop.</summary>
        Public Property ActiveInteractionEvents As InteractionEvents
            Get
                Return mActive
            End Get
            Friend Set(value As InteractionEvents)
                mActive = value
            End Set
        End Property
        Private mActive As InteractionEvents
    End Class

    Public Class ControlDefinitions
        Inherits InvCollection(Of ControlDefinition)

        Friend Overrides Function KeyOf(x As ControlDefinition) As String
            Return x.InternalName
        End Function

        ''' <summary>A second definition with the same internal name throws, as in Inventor.</summary>
        Public Function AddButtonDefinition(DisplayName As String, InternalName As String, Classification As CommandTypesEnum,
                                            Optional ClientId As Object = Nothing, Optional DescriptionText As String = "",
                                            Optional ToolTipText As String = "", Optional StandardIcon As Object = Nothing,
                                            Optional LargeIcon As Object = Nothing,
                                            Optional ButtonDisplay As ButtonDisplayEnum = ButtonDisplayEnum.kDisplayTextInLearningMode) As ButtonDefinition
            If Items.Exists(Function(d) d.InternalName = InternalName) Then
                Throw New ArgumentException("A control definition named '" & InternalName & "' already exists.")
            End If
            ' Only the two names are kept; the description, tooltip, icons and ButtonDisplay given
            ' to the call are dropped, while Inventor's definition keeps them.
            Return AddItem(New ButtonDefinition(DisplayName, InternalName))
        End Function
    End Class

    Public Class ControlDefinition
        Friend Sub New(displayName As String, internalName As String)
            Me.DisplayName = displayName
            Me.InternalName = internalName
        End Sub

        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property InternalName As String
    End Class

    Public Class ButtonDefinition
        Inherits ControlDefinition

        Friend Sub New(displayName As String, internalName As String)
            MyBase.New(displayName, internalName)
        End Sub

        Public Event OnExecute(Context As NameValueMap)

        Public Property Pressed As Boolean

        ''' <summary>Host/test member: runs the command, as a click on the button does.</summary>
        Public Sub Execute()
            RaiseEvent OnExecute(New NameValueMap)
        End Sub
    End Class

    Public Class NameValueMap
    End Class

    Public Class InteractionEvents
        Private ReadOnly mManager As CommandManager

        Friend Sub New(manager As CommandManager)
            mManager = manager
        End Sub

        Public Property InteractionDisabled As Boolean
        Public ReadOnly Property MouseEvents As New MouseEvents

        Public Sub Start()
            mManager.ActiveInteractionEvents = Me
        End Sub

        Public Sub [Stop]()
            If mManager.ActiveInteractionEvents Is Me Then mManager.ActiveInteractionEvents = Nothing
        End Sub
    End Class

    Public Class MouseEvents
        Public Event OnMouseClick(Button As MouseButtonEnum, ShiftKeys As ShiftStateEnum, ModelPosition As Point,
                                  ViewPosition As Point2d, View As View)

        ''' <summary>Host/test member: a left click at modelPosition.</summary>
        Public Sub RaiseClick(modelPosition As Point)
            ' ShiftKeys is always 0, ViewPosition always (0, 0) and View always Nothing, while
            ' Inventor passes the keys held, the click's position in the view and the View clicked
            ' in.
            RaiseEvent OnMouseClick(MouseButtonEnum.kLeftMouseButton, 0, modelPosition, New Point2d(0, 0), Nothing)
        End Sub
    End Class

    ''' <summary>No renderer: the calls do nothing.</summary>
    Public Class View
        Public ReadOnly Property Camera As New Camera

        Public Sub Fit(Optional DoUpdate As Boolean = True)
        End Sub

        Public Sub Update()
        End Sub
    End Class

    Public Class Camera
        Public Property ViewOrientationType As ViewOrientationTypeEnum

        ''' <summary>
        ''' Does nothing in this stub, while Inventor's Apply moves the view to the camera's
        ''' settings.
        ''' </summary>
        Public Sub Apply()
        End Sub
    End Class

End Namespace
