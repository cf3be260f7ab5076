' Adds two nested types to the form: a set of public fields with defaults holding game, team and
' league identifiers, past-game options, JSON text and earlier player records, and a pair tying an
' event value to its abbreviation.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Class TickWorkArgs
        Public GamePk As String = ""
        Public SportID As String = ""
        Public TeamID As String = ""
        ''' <summary>
        ''' Both arrays start with four empty strings, so indexes 0 to 3 are usable without
        ''' resizing.
        ''' </summary>
        Public OTS_LeagueIDs() As String = {"", "", "", ""}
        Public OTS_TeamIDs() As String = {"", "", "", ""}
        Public UsePastGame As Boolean = False
        ''' <summary>
        ''' Defaults to the time each instance is created, not a fixed date.
        ''' </summary>
        Public PastGameDate As Date = Date.Now
        Public LastJSONRead As String = ""
        Public IsDebuggerAttached As Boolean = False
        Public OldHomeRecentBatter As clsPlayer = Nothing
        Public OldHomeRecentPitcher As clsPlayer = Nothing
        Public OldGuestRecentBatter As clsPlayer = Nothing
        Public OldGuestRecentPitcher As clsPlayer = Nothing
        Public HasExistingExport As Boolean = False
    End Class

    Public Class eventAbbreviation
        Public Property Value As String
        Public Property ABV As String

        Public Sub New(ByVal sValue As String, ByVal sABV As String)
            Value = sValue
            ABV = sABV
        End Sub
    End Class
End Class
