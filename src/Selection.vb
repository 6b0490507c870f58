''' <summary>
''' Waits for one mouse click in Inventor and hands its model position to shared state. klick shows
''' a message, starts interaction events, and pumps the message loop until the click handler sets
''' klickpoint and stores the position in opoint.
''' </summary>
Friend Class Selection
    Private WithEvents oMouseEvents As Inventor.MouseEvents

    Public Function klick(ByRef Msg As String) As Boolean

        MsgBox(Msg, , msgboxHeadline)

        ' Cleared before events start, so only a click made during this call ends the wait.
        klickpoint = False

        'Interactionsevent
        Dim oInteractionEvents As Inventor.InteractionEvents
        oInteractionEvents = InvApp.CommandManager.CreateInteractionEvents

        oInteractionEvents.InteractionDisabled = False

        'Referenz für die Events
        oMouseEvents = oInteractionEvents.MouseEvents
        oInteractionEvents.Start()

        'Warten auf Eingabe
        Do Until klickpoint
            ' Keeps Inventor and the UI processing events so that the click handler can run.
            ' Without a click, the loop never ends.
            System.Windows.Forms.Application.DoEvents()
        Loop

        'Interaction stoppen
        oInteractionEvents.Stop()
        'Return
        klick = True

        'Clean up
        oMouseEvents = Nothing
        oInteractionEvents = Nothing

    End Function


    Private Sub oMouseEvents_OnMouseClick(ByVal Button As Inventor.MouseButtonEnum, ByVal ShiftKeys As Inventor.ShiftStateEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oMouseEvents.OnMouseClick
        ' Callers read this point after klick returns.
        opoint = ModelPosition
        klickpoint = True
    End Sub
End Class
