''' <summary>
''' Stores the user's current choices as private string fields, each behind a public property that
''' only reads and writes its field with no checks, so any value, Nothing included, is kept as
''' given. The Serializable attribute marks the class for runtime serialization, which saves and
''' restores the private fields rather than the properties, so renaming a field changes what is
''' stored.
''' </summary>
<Serializable()> Public Class clsSettings

    ''' <summary>
    ''' Every field but the one behind StatsAPI_URL starts as an empty string rather than Nothing,
    ''' so a fresh instance returns "" from these properties until something is assigned.
    ''' </summary>
    Private _EF_ As String = ""
    ' The location for all Exports
    Public Property ExportFolder() As String
        Get
            Return _EF_
        End Get
        Set(ByVal value As String)
            _EF_ = value
        End Set
    End Property

    ''' <summary>
    ''' The ID is kept as text, so nothing here parses or checks it; any conversion to a number is
    ''' left to the caller.
    ''' </summary>
    Private _SID_ As String = ""
    ' The selected SportID of the DropDown
    Public Property SportID() As String
        Get
            Return _SID_
        End Get
        Set(ByVal value As String)
            _SID_ = value
        End Set
    End Property

    Private _TID_ As String = ""
    ' The selected TeamID of the DropDown
    Public Property TeamID() As String
        Get
            Return _TID_
        End Get
        Set(ByVal value As String)
            _TID_ = value
        End Set
    End Property

    ''' <summary>
    ''' Like the IDs above, the game key is plain text, and an empty value is the only sign that no
    ''' game has been chosen.
    ''' </summary>
    Private _GPK_ As String = ""
    ' The Game being displayed on the BoxScore
    Public Property GamePk() As String
        Get
            Return _GPK_
        End Get
        Set(ByVal value As String)
            _GPK_ = value
        End Set
    End Property

    ''' <summary>
    ''' The four league slots and the four team slots below are separate numbered pairs rather than
    ''' an array, so a fifth slot needs its own field and property, and nothing links league slot 1
    ''' to team slot 1.
    ''' </summary>
    Private _OL1_ As String = ""
    Public Property OTS_LeagueID_1() As String
        Get
            Return _OL1_
        End Get
        Set(ByVal value As String)
            _OL1_ = value
        End Set
    End Property
    Private _OL2_ As String = ""
    Public Property OTS_LeagueID_2() As String
        Get
            Return _OL2_
        End Get
        Set(ByVal value As String)
            _OL2_ = value
        End Set
    End Property
    Private _OL3_ As String = ""
    Public Property OTS_LeagueID_3() As String
        Get
            Return _OL3_
        End Get
        Set(ByVal value As String)
            _OL3_ = value
        End Set
    End Property
    Private _OL4_ As String = ""
    Public Property OTS_LeagueID_4() As String
        Get
            Return _OL4_
        End Get
        Set(ByVal value As String)
            _OL4_ = value
        End Set
    End Property


    Private _OT1_ As String = ""
    Public Property OTS_TeamID_1() As String
        Get
            Return _OT1_
        End Get
        Set(ByVal value As String)
            _OT1_ = value
        End Set
    End Property
    Private _OT2_ As String = ""
    Public Property OTS_TeamID_2() As String
        Get
            Return _OT2_
        End Get
        Set(ByVal value As String)
            _OT2_ = value
        End Set
    End Property
    Private _OT3_ As String = ""
    Public Property OTS_TeamID_3() As String
        Get
            Return _OT3_
        End Get
        Set(ByVal value As String)
            _OT3_ = value
        End Set
    End Property
    Private _OT4_ As String = ""
    Public Property OTS_TeamID_4() As String
        Get
            Return _OT4_
        End Get
        Set(ByVal value As String)
            _OT4_ = value
        End Set
    End Property

    ''' <summary>
    ''' This is the one field with a non-empty default, so a new instance already has a base
    ''' address; assigning "" or Nothing replaces it with no fallback.
    ''' </summary>
    Private _SAU_ As String = "https://statsapi.mlb.com"
    ' The base address of the statistics web API
    Public Property StatsAPI_URL() As String
        Get
            Return _SAU_
        End Get
        Set(ByVal value As String)
            _SAU_ = value
        End Set
    End Property


End Class
