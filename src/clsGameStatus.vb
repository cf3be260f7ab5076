''' <summary>
''' The score line, count, outs, runners and matchup of one game, as read from its live feed.
''' </summary>
<Serializable()> _
Public Class clsGameStatus

    ''' <summary>
    ''' Starts every text field as an empty string and each base flag as False, so an unfilled
    ''' status reads as blank text rather than Nothing.
    ''' </summary>
    Sub New()
        Me.abstractGameState = ""
        Me.detailedState = ""
        Me.homeName = ""
        Me.guestName = ""
        Me.currentInning = ""
        Me.inningState = ""
        Me.currentInningOrdinal = ""
        ' isTopInning is text like the other fields, so it starts empty rather than True or False.
        Me.isTopInning = ""
        Me.Home_Runs = ""
        Me.Guest_Runs = ""
        Me.Home_Hits = ""
        Me.Guest_Hits = ""
        Me.Home_Errors = ""
        Me.Guest_Errors = ""
        Me.Home_LOB = ""
        Me.Guest_LOB = ""
        Me.Balls = ""
        Me.Strikes = ""
        Me.Outs = ""
        Me.Bases_1st_Occupied = False
        Me.Bases_1st_LastName = ""
        Me.Bases_2nd_Occupied = False
        Me.Bases_2nd_LastName = ""
        Me.Bases_3rd_Occupied = False
        Me.Bases_3rd_LastName = ""
        Me.BatterFullName = ""
        Me.BatterFirsttName = ""
        Me.BatterLastName = ""
        Me.PitcherFullName = ""
        Me.PitcherFirsttName = ""
        Me.PitcherLastName = ""
    End Sub

    Public Property abstractGameState As String
    Public Property detailedState As String
    Public Property homeName As String
    Public Property guestName As String
    Public Property currentInning As String
    Public Property inningState As String
    Public Property currentInningOrdinal As String
    Public Property isTopInning As String
    ''' <summary>
    ''' Runs, hits, errors, left on base, balls, strikes and outs are strings, so arithmetic needs a
    ''' conversion first, and the empty starting value is not a number.
    ''' </summary>
    Public Property Home_Runs As String
    Public Property Guest_Runs As String
    Public Property Home_Hits As String
    Public Property Guest_Hits As String
    Public Property Home_Errors As String
    Public Property Guest_Errors As String
    Public Property Home_LOB As String
    Public Property Guest_LOB As String
    Public Property Balls As String
    Public Property Strikes As String
    Public Property Outs As String
    ''' <summary>
    ''' Each base pairs a flag with a separate last-name field, and nothing in this class keeps the
    ''' two consistent.
    ''' </summary>
    Public Property Bases_1st_Occupied As Boolean
    Public Property Bases_1st_LastName As String
    Public Property Bases_2nd_Occupied As Boolean
    Public Property Bases_2nd_LastName As String
    Public Property Bases_3rd_Occupied As Boolean
    Public Property Bases_3rd_LastName As String
    ''' <summary>
    ''' Full, first and last names are independent fields; none is built from the others here.
    ''' </summary>
    Public Property BatterFullName As String
    Public Property BatterFirsttName As String
    Public Property BatterLastName As String
    Public Property PitcherFullName As String
    Public Property PitcherFirsttName As String
    Public Property PitcherLastName As String

End Class
