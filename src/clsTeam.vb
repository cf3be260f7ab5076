''' <summary>
''' Holds one team's names, identifier, win-loss figures and player lists as plain public fields and
''' pass-through properties with no logic. Counts and percentages are stored as strings, so any
''' arithmetic or comparison needs the caller to parse them first.
''' </summary>
<Serializable()> Public Class clsTeam
    ''' <summary>
    ''' Both player arrays start as Nothing, so they must be assigned before reading Length or
    ''' indexing; nothing here keeps BattingOrder in step with Players.
    ''' </summary>
    Public Players() As clsPlayer
    Public BattingOrder() As clsPlayer
    ''' <summary>
    ''' Created along with each team, so unlike the arrays these two are never Nothing on a new
    ''' instance.
    ''' </summary>
    Public RecentPitcher As New clsPlayer
    Public RecentBatter As New clsPlayer
    ''' <summary>
    ''' These backing strings have no initializer, so each property returns Nothing, not "", until
    ''' it is set.
    ''' </summary>
    Private _FullName As String
    Private _ShortName As String
    Private _AbbreviationName As String
    Private _API_ID As String
    Private _LocationName As String
    Private _FirstYearOfPlay As String
    ''' <summary>
    ''' Kept as text, so comparing "9" with "10" as strings puts "10" first; parse before ordering
    ''' teams by wins.
    ''' </summary>
    Private _Record_Wins As String
    Private _Record_Losses As String
    ''' <summary>
    ''' Stored as given and never computed from the wins and losses, so a value like ".500" keeps
    ''' its format and can disagree with the counts.
    ''' </summary>
    Private _Record_winningPercentage As String
    Private _leagueRecord_Wins As String
    Private _leagueRecord_Losses As String
    Private _leagueRecord_PCT As String

    Public Property FullName() As String
        Get
            Return _FullName
        End Get
        Set(ByVal value As String)
            _FullName = value
        End Set
    End Property
    Public Property ShortName() As String
        Get
            Return _ShortName
        End Get
        Set(ByVal value As String)
            _ShortName = value
        End Set
    End Property

    Public Property AbbreviationName() As String
        Get
            Return _AbbreviationName
        End Get
        Set(ByVal value As String)
            _AbbreviationName = value
        End Set
    End Property
    ''' <summary>
    ''' The identifier is text, so a lookup must match it exactly; a leading space or zero makes it
    ''' a different key.
    ''' </summary>
    Public Property API_ID() As String
        Get
            Return _API_ID
        End Get
        Set(ByVal value As String)
            _API_ID = value
        End Set
    End Property

    Public Property LocationName() As String
        Get
            Return _LocationName
        End Get
        Set(ByVal value As String)
            _LocationName = value
        End Set
    End Property

    Public Property FirstYearOfPlay() As String
        Get
            Return _FirstYearOfPlay
        End Get
        Set(ByVal value As String)
            _FirstYearOfPlay = value
        End Set
    End Property

    Public Property Record_Wins() As String
        Get
            Return _Record_Wins
        End Get
        Set(ByVal value As String)
            _Record_Wins = value
        End Set
    End Property

    Public Property Record_Losses() As String
        Get
            Return _Record_Losses
        End Get
        Set(ByVal value As String)
            _Record_Losses = value
        End Set
    End Property

    Public Property Record_winningPercentage() As String
        Get
            Return _Record_winningPercentage
        End Get
        Set(ByVal value As String)
            _Record_winningPercentage = value
        End Set
    End Property

    Public Property leagueRecord_Wins() As String
        Get
            Return _leagueRecord_Wins
        End Get
        Set(ByVal value As String)
            _leagueRecord_Wins = value
        End Set
    End Property

    Public Property leagueRecord_Losses() As String
        Get
            Return _leagueRecord_Losses
        End Get
        Set(ByVal value As String)
            _leagueRecord_Losses = value
        End Set
    End Property

    Public Property leagueRecord_PCT() As String
        Get
            Return _leagueRecord_PCT
        End Get
        Set(ByVal value As String)
            _leagueRecord_PCT = value
        End Set
    End Property


End Class
