''' <summary>
''' Holds one player's identity, roster details, batting and pitching figures and at-bat results as
''' a serializable record with no behavior of its own. Every value except the at-bat list is a
''' String that starts as "". No property parses, validates or derives anything, so rates such as
''' averages are kept exactly as the caller supplies them. Callers fill the object through the
''' setters and read it back through the getters, and since no property depends on another they can
''' be set in any order. Because the class is marked Serializable, runtime formatters save and
''' restore its private fields rather than its properties.
''' </summary>
<System.Serializable()> Public Class clsPlayer
    ''' <summary>
    ''' Created with each instance, so a new player starts with an empty list rather than Nothing.
    ''' The getter hands out this same list, so items added through AtBatResults change the player's
    ''' own results.
    ''' </summary>
    Private _AtBatResults As New List(Of clsAtBatResult)
    Public Property AtBatResults() As List(Of clsAtBatResult)
        Get
            Return _AtBatResults
        End Get
        Set(ByVal value As List(Of clsAtBatResult))
            ' Replaces the reference instead of copying items, so later changes to the caller's
            ' list show up here. No check stops Nothing from being stored, after which the getter
            ' returns Nothing.
            _AtBatResults = value
        End Set
    End Property
#Region "Roster_Data"
    ''' <summary>
    ''' Starting at "" means reading the ID before assignment yields an empty string, not Nothing.
    ''' Being a String, it compares as text, so "07" and "7" are different IDs.
    ''' </summary>
    Private _Player_ID As String = ""
    Public Property Player_ID() As String
        Get
            Return _Player_ID
        End Get
        Set(ByVal value As String)
            _Player_ID = value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from firstName and lastName. None of the three is built from the others, so
    ''' changing one leaves the rest unchanged.
    ''' </summary>
    Private _fullName As String = ""
    Public Property fullName() As String
        Get
            Return _fullName
        End Get
        Set(ByVal value As String)
            _fullName = value
        End Set
    End Property
    Private _firstName As String = ""
    Public Property firstName() As String
        Get
            Return _firstName
        End Get
        Set(ByVal value As String)
            _firstName = value
        End Set
    End Property
    Private _lastName As String = ""
    Public Property lastName() As String
        Get
            Return _lastName
        End Get
        Set(ByVal value As String)
            _lastName = value
        End Set
    End Property
    Private _RosterDescription As String = ""
    Public Property RosterDescription() As String
        Get
            Return _RosterDescription
        End Get
        Set(ByVal value As String)
            _RosterDescription = value
        End Set
    End Property
    ''' <summary>
    ''' Free text with no fixed set of values enforced here. Whatever the setter receives is stored
    ''' as is, including case and spacing.
    ''' </summary>
    Private _HomeOrAwayTeam As String = ""
    Public Property HomeOrAwayTeam() As String
        Get
            Return _HomeOrAwayTeam
        End Get
        Set(ByVal value As String)
            _HomeOrAwayTeam = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text rather than a number, so leading zeros survive. A sort on this property
    ''' orders "10" before "9".
    ''' </summary>
    Private _jerseyNumber As String = ""
    Public Property jerseyNumber() As String
        Get
            Return _jerseyNumber
        End Get
        Set(ByVal value As String)
            _jerseyNumber = value
        End Set
    End Property
    ''' <summary>
    ''' The three position properties are independent, so setting position_code fills neither
    ''' position_name nor position_abbreviation. Callers must assign all three to keep them
    ''' consistent.
    ''' </summary>
    Private _position_code As String = ""
    Public Property position_code() As String
        Get
            Return _position_code
        End Get
        Set(ByVal value As String)
            _position_code = value
        End Set
    End Property
    Private _position_name As String = ""
    Public Property position_name() As String
        Get
            Return _position_name
        End Get
        Set(ByVal value As String)
            _position_name = value
        End Set
    End Property
    Private _position_abbreviation As String = ""
    Public Property position_abbreviation() As String
        Get
            Return _position_abbreviation
        End Get
        Set(ByVal value As String)
            _position_abbreviation = value
        End Set
    End Property
#End Region
#Region "Seastats Batting"
    ''' <summary>
    ''' Values in the seastats_batting_ group are stored as text with no conversion, so any sum or
    ''' comparison must parse them first. For example, Integer.Parse on a never-set
    ''' seastats_batting_runs throws, because the value is still "".
    ''' </summary>
    Private _seastats_batting_runs As String = ""
    Public Property seastats_batting_runs() As String
        Get
            Return _seastats_batting_runs
        End Get
        Set(ByVal value As String)
            _seastats_batting_runs = value
        End Set
    End Property
    Private _seastats_batting_doubles As String = ""
    Public Property seastats_batting_doubles() As String
        Get
            Return _seastats_batting_doubles
        End Get
        Set(ByVal value As String)
            _seastats_batting_doubles = value
        End Set
    End Property
    Private _seastats_batting_triples As String = ""
    Public Property seastats_batting_triples() As String
        Get
            Return _seastats_batting_triples
        End Get
        Set(ByVal value As String)
            _seastats_batting_triples = value
        End Set
    End Property
    Private _seastats_batting_homeRuns As String = ""
    Public Property seastats_batting_homeRuns() As String
        Get
            Return _seastats_batting_homeRuns
        End Get
        Set(ByVal value As String)
            _seastats_batting_homeRuns = value
        End Set
    End Property
    Private _seastats_batting_strikeOuts As String = ""
    Public Property seastats_batting_strikeOuts() As String
        Get
            Return _seastats_batting_strikeOuts
        End Get
        Set(ByVal value As String)
            _seastats_batting_strikeOuts = value
        End Set
    End Property
    Private _seastats_batting_hits As String = ""
    Public Property seastats_batting_hits() As String
        Get
            Return _seastats_batting_hits
        End Get
        Set(ByVal value As String)
            _seastats_batting_hits = value
        End Set
    End Property
    ''' <summary>
    ''' seastats_batting_avg is not computed from hits and atBats. With hits "30" and atBats "100",
    ''' avg keeps whatever was last assigned until a caller sets it, for example to ".300".
    ''' </summary>
    Private _seastats_batting_atBats As String = ""
    Public Property seastats_batting_atBats() As String
        Get
            Return _seastats_batting_atBats
        End Get
        Set(ByVal value As String)
            _seastats_batting_atBats = value
        End Set
    End Property
    Private _seastats_batting_avg As String = ""
    Public Property seastats_batting_avg() As String
        Get
            Return _seastats_batting_avg
        End Get
        Set(ByVal value As String)
            _seastats_batting_avg = value
        End Set
    End Property
    Private _seastats_batting_obp As String = ""
    Public Property seastats_batting_obp() As String
        Get
            Return _seastats_batting_obp
        End Get
        Set(ByVal value As String)
            _seastats_batting_obp = value
        End Set
    End Property
    Private _seastats_batting_slg As String = ""
    Public Property seastats_batting_slg() As String
        Get
            Return _seastats_batting_slg
        End Get
        Set(ByVal value As String)
            _seastats_batting_slg = value
        End Set
    End Property
    ''' <summary>
    ''' Independent of seastats_batting_obp and seastats_batting_slg. Setting obp to ".350" and slg
    ''' to ".450" leaves ops at its previous value.
    ''' </summary>
    Private _seastats_batting_ops As String = ""
    Public Property seastats_batting_ops() As String
        Get
            Return _seastats_batting_ops
        End Get
        Set(ByVal value As String)
            _seastats_batting_ops = value
        End Set
    End Property
    Private _seastats_batting_stolenBases As String = ""
    Public Property seastats_batting_stolenBases() As String
        Get
            Return _seastats_batting_stolenBases
        End Get
        Set(ByVal value As String)
            _seastats_batting_stolenBases = value
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as supplied, so whether it holds a fraction or a percent figure depends on
    ''' the caller. Nothing here scales or formats it.
    ''' </summary>
    Private _seastats_batting_stolenBasePercentage As String = ""
    Public Property seastats_batting_stolenBasePercentage() As String
        Get
            Return _seastats_batting_stolenBasePercentage
        End Get
        Set(ByVal value As String)
            _seastats_batting_stolenBasePercentage = value
        End Set
    End Property
    Private _seastats_batting_rbi As String = ""
    Public Property seastats_batting_rbi() As String
        Get
            Return _seastats_batting_rbi
        End Get
        Set(ByVal value As String)
            _seastats_batting_rbi = value
        End Set
    End Property
#End Region
#Region "Stats_Batting"
    ''' <summary>
    ''' The stats_batting_ group uses fields separate from seastats_batting_, and writing to one
    ''' group never updates the other. This group has baseOnBalls and leftOnBase, which
    ''' seastats_batting_ lacks. It lacks avg, obp, slg, ops and stolenBasePercentage.
    ''' </summary>
    Private _stats_batting_runs As String = ""
    Public Property stats_batting_runs() As String
        Get
            Return _stats_batting_runs
        End Get
        Set(ByVal value As String)
            _stats_batting_runs = value
        End Set
    End Property
    Private _stats_batting_doubles As String = ""
    Public Property stats_batting_doubles() As String
        Get
            Return _stats_batting_doubles
        End Get
        Set(ByVal value As String)
            _stats_batting_doubles = value
        End Set
    End Property
    Private _stats_batting_triples As String = ""
    Public Property stats_batting_triples() As String
        Get
            Return _stats_batting_triples
        End Get
        Set(ByVal value As String)
            _stats_batting_triples = value
        End Set
    End Property
    Private _stats_batting_homeRuns As String = ""
    Public Property stats_batting_homeRuns() As String
        Get
            Return _stats_batting_homeRuns
        End Get
        Set(ByVal value As String)
            _stats_batting_homeRuns = value
        End Set
    End Property
    Private _stats_batting_strikeOuts As String = ""
    Public Property stats_batting_strikeOuts() As String
        Get
            Return _stats_batting_strikeOuts
        End Get
        Set(ByVal value As String)
            _stats_batting_strikeOuts = value
        End Set
    End Property
    ''' <summary>
    ''' This property has no counterpart in the seastats_batting_ group, so code that copies one
    ''' group into the other must skip it or handle it separately.
    ''' </summary>
    Private _stats_batting_baseOnBalls As String = ""
    Public Property stats_batting_baseOnBalls() As String
        Get
            Return _stats_batting_baseOnBalls
        End Get
        Set(ByVal value As String)
            _stats_batting_baseOnBalls = value
        End Set
    End Property
    Private _stats_batting_hits As String = ""
    Public Property stats_batting_hits() As String
        Get
            Return _stats_batting_hits
        End Get
        Set(ByVal value As String)
            _stats_batting_hits = value
        End Set
    End Property
    Private _stats_batting_atBats As String = ""
    Public Property stats_batting_atBats() As String
        Get
            Return _stats_batting_atBats
        End Get
        Set(ByVal value As String)
            _stats_batting_atBats = value
        End Set
    End Property
    Private _stats_batting_stolenBases As String = ""
    Public Property stats_batting_stolenBases() As String
        Get
            Return _stats_batting_stolenBases
        End Get
        Set(ByVal value As String)
            _stats_batting_stolenBases = value
        End Set
    End Property
    Private _stats_batting_rbi As String = ""
    Public Property stats_batting_rbi() As String
        Get
            Return _stats_batting_rbi
        End Get
        Set(ByVal value As String)
            _stats_batting_rbi = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other counts, it is a String, so a caller totalling it across players must parse
    ''' each value and decide how to treat an unset "".
    ''' </summary>
    Private _stats_batting_leftOnBase As String = ""
    Public Property stats_batting_leftOnBase() As String
        Get
            Return _stats_batting_leftOnBase
        End Get
        Set(ByVal value As String)
            _stats_batting_leftOnBase = value
        End Set
    End Property
#End Region
#Region "Stats Pitching"
    ''' <summary>
    ''' Pitching values live on the same class as batting values, so one instance can carry both.
    ''' Nothing checks position_code before these are written.
    ''' </summary>
    Private _stats_pitching_strikeOuts As String = ""
    Public Property stats_pitching_strikeOuts() As String
        Get
            Return _stats_pitching_strikeOuts
        End Get
        Set(ByVal value As String)
            _stats_pitching_strikeOuts = value
        End Set
    End Property
    Private _stats_pitching_baseOnBalls As String = ""
    Public Property stats_pitching_baseOnBalls() As String
        Get
            Return _stats_pitching_baseOnBalls
        End Get
        Set(ByVal value As String)
            _stats_pitching_baseOnBalls = value
        End Set
    End Property
    Private _stats_pitching_hits As String = ""
    Public Property stats_pitching_hits() As String
        Get
            Return _stats_pitching_hits
        End Get
        Set(ByVal value As String)
            _stats_pitching_hits = value
        End Set
    End Property
    ''' <summary>
    ''' stats_pitching_numberOfPitches and stats_pitching_pitchesThrown are two separate fields, and
    ''' neither is copied into the other. A reader sees only what was written to that specific
    ''' property.
    ''' </summary>
    Private _stats_pitching_numberOfPitches As String = ""
    Public Property stats_pitching_numberOfPitches() As String
        Get
            Return _stats_pitching_numberOfPitches
        End Get
        Set(ByVal value As String)
            _stats_pitching_numberOfPitches = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as text, so a value such as "6.2" comes back exactly as written, with no rounding or
    ''' reformatting.
    ''' </summary>
    Private _stats_pitching_inningsPitched As String = ""
    Public Property stats_pitching_inningsPitched() As String
        Get
            Return _stats_pitching_inningsPitched
        End Get
        Set(ByVal value As String)
            _stats_pitching_inningsPitched = value
        End Set
    End Property
    Private _stats_pitching_battersFaced As String = ""
    Public Property stats_pitching_battersFaced() As String
        Get
            Return _stats_pitching_battersFaced
        End Get
        Set(ByVal value As String)
            _stats_pitching_battersFaced = value
        End Set
    End Property
    Private _stats_pitching_pitchesThrown As String = ""
    Public Property stats_pitching_pitchesThrown() As String
        Get
            Return _stats_pitching_pitchesThrown
        End Get
        Set(ByVal value As String)
            _stats_pitching_pitchesThrown = value
        End Set
    End Property
    Private _stats_pitching_balls As String = ""
    Public Property stats_pitching_balls() As String
        Get
            Return _stats_pitching_balls
        End Get
        Set(ByVal value As String)
            _stats_pitching_balls = value
        End Set
    End Property
    Private _stats_pitching_strikes As String = ""
    Public Property stats_pitching_strikes() As String
        Get
            Return _stats_pitching_strikes
        End Get
        Set(ByVal value As String)
            _stats_pitching_strikes = value
        End Set
    End Property
    ''' <summary>
    ''' Not derived from stats_pitching_strikes and stats_pitching_pitchesThrown. With strikes "60"
    ''' and pitchesThrown "100", it keeps its own value until set, for instance to "60" or ".600".
    ''' </summary>
    Private _stats_pitching_strikePercentage As String = ""
    Public Property stats_pitching_strikePercentage() As String
        Get
            Return _stats_pitching_strikePercentage
        End Get
        Set(ByVal value As String)
            _stats_pitching_strikePercentage = value
        End Set
    End Property
#End Region
#Region "Seastats Pitching"
    ''' <summary>
    ''' The seastats_pitching_ group has its own fields alongside the stats_pitching_ group, with no
    ''' shared storage. It adds figures the other group lacks, such as gamesStarted, wins, losses,
    ''' saves, holds, era and whip.
    ''' </summary>
    Private _seastats_pitching_gamesStarted As String = ""
    Public Property seastats_pitching_gamesStarted() As String
        Get
            Return _seastats_pitching_gamesStarted
        End Get
        Set(ByVal value As String)
            _seastats_pitching_gamesStarted = value
        End Set
    End Property
    Private _seastats_pitching_strikeOuts As String = ""
    Public Property seastats_pitching_strikeOuts() As String
        Get
            Return _seastats_pitching_strikeOuts
        End Get
        Set(ByVal value As String)
            _seastats_pitching_strikeOuts = value
        End Set
    End Property
    Private _seastats_pitching_baseOnBalls As String = ""
    Public Property seastats_pitching_baseOnBalls() As String
        Get
            Return _seastats_pitching_baseOnBalls
        End Get
        Set(ByVal value As String)
            _seastats_pitching_baseOnBalls = value
        End Set
    End Property
    ''' <summary>
    ''' Stored, not calculated from innings, walks or hits. It goes stale if only the counting
    ''' fields are updated.
    ''' </summary>
    Private _seastats_pitching_era As String = ""
    Public Property seastats_pitching_era() As String
        Get
            Return _seastats_pitching_era
        End Get
        Set(ByVal value As String)
            _seastats_pitching_era = value
        End Set
    End Property
    Private _seastats_pitching_numberOfPitches As String = ""
    Public Property seastats_pitching_numberOfPitches() As String
        Get
            Return _seastats_pitching_numberOfPitches
        End Get
        Set(ByVal value As String)
            _seastats_pitching_numberOfPitches = value
        End Set
    End Property
    Private _seastats_pitching_inningsPitched As String = ""
    Public Property seastats_pitching_inningsPitched() As String
        Get
            Return _seastats_pitching_inningsPitched
        End Get
        Set(ByVal value As String)
            _seastats_pitching_inningsPitched = value
        End Set
    End Property
    Private _seastats_pitching_wins As String = ""
    Public Property seastats_pitching_wins() As String
        Get
            Return _seastats_pitching_wins
        End Get
        Set(ByVal value As String)
            _seastats_pitching_wins = value
        End Set
    End Property
    Private _seastats_pitching_losses As String = ""
    Public Property seastats_pitching_losses() As String
        Get
            Return _seastats_pitching_losses
        End Get
        Set(ByVal value As String)
            _seastats_pitching_losses = value
        End Set
    End Property
    ''' <summary>
    ''' Saves and saveOpportunities are separate strings, and nothing checks that saves stays at or
    ''' below opportunities.
    ''' </summary>
    Private _seastats_pitching_saves As String = ""
    Public Property seastats_pitching_saves() As String
        Get
            Return _seastats_pitching_saves
        End Get
        Set(ByVal value As String)
            _seastats_pitching_saves = value
        End Set
    End Property
    Private _seastats_pitching_saveOpportunities As String = ""
    Public Property seastats_pitching_saveOpportunities() As String
        Get
            Return _seastats_pitching_saveOpportunities
        End Get
        Set(ByVal value As String)
            _seastats_pitching_saveOpportunities = value
        End Set
    End Property
    Private _seastats_pitching_holds As String = ""
    Public Property seastats_pitching_holds() As String
        Get
            Return _seastats_pitching_holds
        End Get
        Set(ByVal value As String)
            _seastats_pitching_holds = value
        End Set
    End Property
    ''' <summary>
    ''' Like era, this is held as given and is not worked out from seastats_pitching_baseOnBalls,
    ''' hits or seastats_pitching_inningsPitched.
    ''' </summary>
    Private _seastats_pitching_whip As String = ""
    Public Property seastats_pitching_whip() As String
        Get
            Return _seastats_pitching_whip
        End Get
        Set(ByVal value As String)
            _seastats_pitching_whip = value
        End Set
    End Property
    Private _seastats_pitching_battersFaced As String = ""
    Public Property seastats_pitching_battersFaced() As String
        Get
            Return _seastats_pitching_battersFaced
        End Get
        Set(ByVal value As String)
            _seastats_pitching_battersFaced = value
        End Set
    End Property
    Private _seastats_pitching_gamesPitched As String = ""
    Public Property seastats_pitching_gamesPitched() As String
        Get
            Return _seastats_pitching_gamesPitched
        End Get
        Set(ByVal value As String)
            _seastats_pitching_gamesPitched = value
        End Set
    End Property
    Private _seastats_pitching_completeGames As String = ""
    Public Property seastats_pitching_completeGames() As String
        Get
            Return _seastats_pitching_completeGames
        End Get
        Set(ByVal value As String)
            _seastats_pitching_completeGames = value
        End Set
    End Property
    Private _seastats_pitching_shutouts As String = ""
    Public Property seastats_pitching_shutouts() As String
        Get
            Return _seastats_pitching_shutouts
        End Get
        Set(ByVal value As String)
            _seastats_pitching_shutouts = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from seastats_pitching_numberOfPitches, just as in the stats_pitching_ group. The
    ''' two can hold different values.
    ''' </summary>
    Private _seastats_pitching_pitchesThrown As String = ""
    Public Property seastats_pitching_pitchesThrown() As String
        Get
            Return _seastats_pitching_pitchesThrown
        End Get
        Set(ByVal value As String)
            _seastats_pitching_pitchesThrown = value
        End Set
    End Property
    Private _seastats_pitching_balls As String = ""
    Public Property seastats_pitching_balls() As String
        Get
            Return _seastats_pitching_balls
        End Get
        Set(ByVal value As String)
            _seastats_pitching_balls = value
        End Set
    End Property
    Private _seastats_pitching_strikes As String = ""
    Public Property seastats_pitching_strikes() As String
        Get
            Return _seastats_pitching_strikes
        End Get
        Set(ByVal value As String)
            _seastats_pitching_strikes = value
        End Set
    End Property
    ''' <summary>
    ''' Independent of wins and losses. With wins "6" and losses "4", it keeps its last assigned
    ''' value ("" on a new instance) until a caller sets something such as ".600".
    ''' </summary>
    Private _seastats_pitching_winPercentage As String = ""
    Public Property seastats_pitching_winPercentage() As String
        Get
            Return _seastats_pitching_winPercentage
        End Get
        Set(ByVal value As String)
            _seastats_pitching_winPercentage = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' A String rather than a Boolean, so any text can be stored. Code testing this flag must match
    ''' its writers on the exact value, because "True", "true" and "1" compare unequal as strings.
    ''' </summary>
    Private _isCurrentBatter As String = ""
    Public Property isCurrentBatter() As String
        Get
            Return _isCurrentBatter
        End Get
        Set(ByVal value As String)
            _isCurrentBatter = value
        End Set
    End Property
    ''' <summary>
    ''' Set independently of isCurrentBatter. Nothing here stops both flags from holding the same
    ''' value at once, or clears the flag on other players.
    ''' </summary>
    Private _isCurrentPitcher As String = ""
    Public Property isCurrentPitcher() As String
        Get
            Return _isCurrentPitcher
        End Get
        Set(ByVal value As String)
            _isCurrentPitcher = value
        End Set
    End Property
End Class
