' Holds one player's identity, position, batting and pitching figures and at-bat results as a
' serializable data object with no behaviour of its own. The constructor sets every String
' property to "" and creates an empty AtBatResults list, so a new instance has no Nothing values
' until a caller assigns one. Other code fills and reads the properties through the public setters
' and getters. Every figure is text, so a caller has to parse it before doing arithmetic.
Imports System

''' <summary>
''' Serializing a player also serializes each clsAtBatResult in AtBatResults, so that type must be
''' serializable too. BinaryFormatter-style deserialization skips Sub New, so a restored object
''' keeps whatever values were stored, including Nothing.
''' </summary>
<Serializable()> _
Public Class clsPlayer

    ''' <summary>
    ''' Assigns a default to each property below, so string methods such as Length or Trim are safe
    ''' on a fresh object. A new property should get a matching line here, or it will start as
    ''' Nothing.
    ''' </summary>
    Sub New()

        ' Starts the list empty so results can be appended with Add without a null check.
        Me.AtBatResults = New List(Of clsAtBatResult)
        Me.Player_ID = ""
        Me.fullName = ""
        Me.firstName = ""
        Me.lastName = ""
        Me.RosterDescription = ""
        Me.HomeOrAwayTeam = ""
        Me.jerseyNumber = ""

        ' Position fields start as "", which also stands for "position not assigned", because
        ' there is no separate flag.
        Me.position_code = ""
        Me.position_name = ""
        Me.position_abbreviation = ""

        ' The seastats_ batting group is a separate set from the stats_ batting group below. For
        ' example, setting stats_batting_hits leaves seastats_batting_hits unchanged.
        Me.seastats_batting_runs = ""
        Me.seastats_batting_doubles = ""
        Me.seastats_batting_triples = ""
        Me.seastats_batting_homeRuns = ""
        Me.seastats_batting_strikeOuts = ""
        Me.seastats_batting_hits = ""
        Me.seastats_batting_atBats = ""
        Me.seastats_batting_avg = ""
        Me.seastats_batting_obp = ""
        Me.seastats_batting_slg = ""
        Me.seastats_batting_ops = ""
        Me.seastats_batting_stolenBases = ""
        Me.seastats_batting_stolenBasePercentage = ""
        Me.seastats_batting_rbi = ""


        ' stats_batting_summary is the only batting entry here whose name does not suggest a count
        ' or rate. It is still initialised the same way.
        Me.stats_batting_summary = ""
        Me.stats_batting_gamesPlayed = ""
        Me.stats_batting_flyOuts = ""
        Me.stats_batting_groundOuts = ""
        Me.stats_batting_airOuts = ""
        Me.stats_batting_runs = ""
        Me.stats_batting_doubles = ""
        Me.stats_batting_triples = ""
        Me.stats_batting_homeRuns = ""
        Me.stats_batting_strikeOuts = ""
        Me.stats_batting_baseOnBalls = ""
        Me.stats_batting_intentionalWalks = ""
        Me.stats_batting_hits = ""
        Me.stats_batting_hitByPitch = ""
        Me.stats_batting_atBats = ""
        Me.stats_batting_caughtStealing = ""
        Me.stats_batting_stolenBases = ""
        Me.stats_batting_stolenBasePercentage = ""
        Me.stats_batting_groundIntoDoublePlay = ""
        Me.stats_batting_plateAppearances = ""
        Me.stats_batting_totalBases = ""
        Me.stats_batting_rbi = ""
        Me.stats_batting_leftOnBase = ""
        Me.stats_batting_sacBunts = ""
        Me.stats_batting_sacFlies = ""
        Me.stats_batting_catchersInterference = ""
        Me.stats_batting_pickoffs = ""
        Me.stats_batting_atBatsPerHomeRun = ""
        Me.stats_batting_popOuts = ""
        Me.stats_batting_lineOuts = ""

        ' The pitching defaults follow the same pattern. A player object carries both batting and
        ' pitching slots whatever the player's position.
        Me.stats_pitching_strikeOuts = ""
        Me.stats_pitching_baseOnBalls = ""
        Me.stats_pitching_hits = ""
        Me.stats_pitching_numberOfPitches = ""
        Me.stats_pitching_inningsPitched = ""
        Me.stats_pitching_battersFaced = ""
        Me.stats_pitching_pitchesThrown = ""
        Me.stats_pitching_balls = ""
        Me.stats_pitching_strikes = ""
        Me.stats_pitching_strikePercentage = ""

        Me.seastats_pitching_gamesStarted = ""
        Me.seastats_pitching_strikeOuts = ""
        Me.seastats_pitching_baseOnBalls = ""
        Me.seastats_pitching_era = ""
        Me.seastats_pitching_numberOfPitches = ""
        Me.seastats_pitching_inningsPitched = ""
        Me.seastats_pitching_wins = ""
        Me.seastats_pitching_losses = ""
        Me.seastats_pitching_saves = ""
        Me.seastats_pitching_saveOpportunities = ""
        Me.seastats_pitching_holds = ""
        Me.seastats_pitching_whip = ""
        Me.seastats_pitching_battersFaced = ""
        Me.seastats_pitching_gamesPitched = ""
        Me.seastats_pitching_completeGames = ""
        Me.seastats_pitching_shutouts = ""
        Me.seastats_pitching_pitchesThrown = ""
        Me.seastats_pitching_balls = ""
        Me.seastats_pitching_strikes = ""
        Me.seastats_pitching_winPercentage = ""

        ' These flags are strings rather than Booleans, and start empty. Code that tests them must
        ' compare against whatever text the setter writes.
        Me.isCurrentBatter = ""
        Me.isCurrentPitcher = ""

    End Sub

    ''' <summary>
    ''' The setter is public, so a caller can replace the list or set it to Nothing after
    ''' construction. Code reading it then loses the guarantee made by Sub New.
    ''' </summary>
    Public Property AtBatResults As List(Of clsAtBatResult)

    ''' <summary>
    ''' Each property is an auto-property whose value sits in a hidden backing field, so any string
    ''' can be stored, with no validation.
    ''' </summary>
    Public Property Player_ID As String
    Public Property fullName As String
    Public Property firstName As String
    Public Property lastName As String
    Public Property RosterDescription As String
    Public Property HomeOrAwayTeam As String

    ''' <summary>
    ''' jerseyNumber is text, so a value like "07" keeps its leading zero. Sorting these values is
    ''' alphabetical: "10" sorts before "9".
    ''' </summary>
    Public Property jerseyNumber As String
    Public Property position_code As String
    Public Property position_name As String
    Public Property position_abbreviation As String

    ''' <summary>
    ''' Counts are stored as text, so "3" &amp; "2" gives "32", not 5. Integer.Parse("") throws a
    ''' FormatException, while Integer.TryParse on "" returns False and yields 0, which is the safer
    ''' way to total empty fields.
    ''' </summary>
    Public Property seastats_batting_runs As String
    Public Property seastats_batting_doubles As String
    Public Property seastats_batting_triples As String
    Public Property seastats_batting_homeRuns As String
    Public Property seastats_batting_strikeOuts As String
    Public Property seastats_batting_hits As String
    Public Property seastats_batting_atBats As String
    ''' <summary>
    ''' The rate values (avg, obp, slg, ops) keep exactly the text they were given. Converting them
    ''' with Decimal.Parse depends on the current culture's decimal separator.
    ''' </summary>
    Public Property seastats_batting_avg As String
    Public Property seastats_batting_obp As String
    Public Property seastats_batting_slg As String
    Public Property seastats_batting_ops As String
    Public Property seastats_batting_stolenBases As String
    Public Property seastats_batting_stolenBasePercentage As String
    Public Property seastats_batting_rbi As String

    Public Property stats_batting_summary As String
    Public Property stats_batting_gamesPlayed As String
    Public Property stats_batting_flyOuts As String
    Public Property stats_batting_groundOuts As String
    Public Property stats_batting_airOuts As String
    Public Property stats_batting_runs As String
    Public Property stats_batting_doubles As String
    Public Property stats_batting_triples As String
    Public Property stats_batting_homeRuns As String
    Public Property stats_batting_strikeOuts As String
    Public Property stats_batting_baseOnBalls As String
    Public Property stats_batting_intentionalWalks As String
    Public Property stats_batting_hits As String
    Public Property stats_batting_hitByPitch As String
    Public Property stats_batting_atBats As String
    Public Property stats_batting_caughtStealing As String
    Public Property stats_batting_stolenBases As String
    ''' <summary>
    ''' A percentage is held as text and is not derived here from stolenBases and caughtStealing.
    ''' Changing those counts does not update it.
    ''' </summary>
    Public Property stats_batting_stolenBasePercentage As String
    Public Property stats_batting_groundIntoDoublePlay As String
    Public Property stats_batting_plateAppearances As String
    Public Property stats_batting_totalBases As String
    Public Property stats_batting_rbi As String
    Public Property stats_batting_leftOnBase As String
    Public Property stats_batting_sacBunts As String
    Public Property stats_batting_sacFlies As String
    Public Property stats_batting_catchersInterference As String
    Public Property stats_batting_pickoffs As String
    Public Property stats_batting_atBatsPerHomeRun As String
    Public Property stats_batting_popOuts As String
    Public Property stats_batting_lineOuts As String

    ''' <summary>
    ''' The stats_pitching group has 10 entries, fewer than the 20 seastats_pitching entries below.
    ''' Code copying between the two groups must not assume they match one to one.
    ''' </summary>
    Public Property stats_pitching_strikeOuts As String
    Public Property stats_pitching_baseOnBalls As String
    Public Property stats_pitching_hits As String
    Public Property stats_pitching_numberOfPitches As String
    Public Property stats_pitching_inningsPitched As String
    Public Property stats_pitching_battersFaced As String
    Public Property stats_pitching_pitchesThrown As String
    Public Property stats_pitching_balls As String
    Public Property stats_pitching_strikes As String
    Public Property stats_pitching_strikePercentage As String


    Public Property seastats_pitching_gamesStarted As String
    Public Property seastats_pitching_strikeOuts As String
    Public Property seastats_pitching_baseOnBalls As String
    ''' <summary>
    ''' era and whip are stored as supplied, not computed from the innings and runs fields, so they
    ''' can disagree with those fields if only some are updated.
    ''' </summary>
    Public Property seastats_pitching_era As String
    Public Property seastats_pitching_numberOfPitches As String
    Public Property seastats_pitching_inningsPitched As String
    Public Property seastats_pitching_wins As String
    Public Property seastats_pitching_losses As String
    Public Property seastats_pitching_saves As String
    Public Property seastats_pitching_saveOpportunities As String
    Public Property seastats_pitching_holds As String
    Public Property seastats_pitching_whip As String
    Public Property seastats_pitching_battersFaced As String
    Public Property seastats_pitching_gamesPitched As String
    Public Property seastats_pitching_completeGames As String
    Public Property seastats_pitching_shutouts As String
    Public Property seastats_pitching_pitchesThrown As String
    Public Property seastats_pitching_balls As String
    Public Property seastats_pitching_strikes As String
    Public Property seastats_pitching_winPercentage As String

    ''' <summary>
    ''' "" here does not necessarily mean false. Any non-empty text a caller writes is kept as-is.
    ''' </summary>
    Public Property isCurrentBatter As String
    Public Property isCurrentPitcher As String

End Class
