' Part of the stand-in environment, not of Inventor's API.
'
' Two Lib.Harmony prefixes, applied once per process when the first stand-in Application is created:
'
' 1. Marshal.ReleaseComObject(Object): the add-in releases every Inventor object with it (363 calls).
'    The stand-in's objects are plain .NET objects, for which the call throws ("Value must be a Com
'    object") and breaks every job. For an object of this assembly the prefix skips the original
'    and returns 0; any other object goes to the original call unchanged.
'
' 2. Process.Start(String): the add-in hands URLs (module pages, registration, help) to the browser
'    through it, and under Mono on Linux that call fails. The prefix records the URL in
'    Browser.Urls, raises Browser.UrlOpened and skips the real call (it returns Nothing).

Namespace Inventor

    ''' <summary>Part of the stand-in environment, not of Inventor's API: the URLs the add-in opened.</summary>
    Public Class Browser
        Public Shared ReadOnly Urls As New List(Of String)
        Public Shared Event UrlOpened(url As String)

        Friend Shared Sub Open(url As String)
            SyncLock Urls
                Urls.Add(url)
            End SyncLock
            RaiseEvent UrlOpened(url)
        End Sub
    End Class

    Friend NotInheritable Class StandInPatches
        Private Shared mApplied As Boolean

        Friend Shared Sub Apply()
            SyncLock GetType(StandInPatches)
                If mApplied Then Return
                Dim h As New Harmony("Inventor.StandIn")
                h.Patch(GetType(Marshal).GetMethod("ReleaseComObject", {GetType(Object)}),
                        prefix:=New HarmonyMethod(GetType(StandInPatches).GetMethod(NameOf(ReleasePrefix), BindingFlags.Static Or BindingFlags.NonPublic)))
                h.Patch(GetType(Process).GetMethod("Start", {GetType(String)}),
                        prefix:=New HarmonyMethod(GetType(StandInPatches).GetMethod(NameOf(StartPrefix), BindingFlags.Static Or BindingFlags.NonPublic)))
                mApplied = True
            End SyncLock
        End Sub

        Private Shared Function ReleasePrefix(__args As Object(), ByRef __result As Integer) As Boolean
            Dim o = __args(0)
            If o IsNot Nothing AndAlso o.GetType().Assembly Is GetType(StandInPatches).Assembly Then
                __result = 0
                Return False
            End If
            Return True
        End Function

        Private Shared Function StartPrefix(__args As Object(), ByRef __result As Process) As Boolean
            Browser.Open(CStr(__args(0)))
            __result = Nothing
            Return False
        End Function
    End Class

End Namespace
