''' <summary>
''' Holds configuration values as serializable strings: an export folder, sport, team and game
''' identifiers, and four numbered pairs of OTS_LeagueID_ and OTS_TeamID_ entries. Each property
''' wraps a private field that starts as "", with no validation. Because the class is Serializable,
''' runtime formatters record the short private field names. Renaming one can stop previously saved
''' settings from loading back into its property.
''' </summary>
<System.Serializable()> Public Class clsSettings
    Private _EF_ As String = ""
    ''' <summary>
    ''' Stored as given, with no check that the folder exists and no trailing separator added.
    ''' </summary>
    Public Property ExportFolder() As String
        Get
            Return _EF_
        End Get
        Set(ByVal value As String)
            _EF_ = value
        End Set
    End Property
    Private _SID_ As String = ""
    Public Property SportID() As String
        Get
            Return _SID_
        End Get
        Set(ByVal value As String)
            _SID_ = value
        End Set
    End Property
    Private _TID_ As String = ""
    Public Property TeamID() As String
        Get
            Return _TID_
        End Get
        Set(ByVal value As String)
            _TID_ = value
        End Set
    End Property
    Private _GPK_ As String = ""
    ''' <summary>
    ''' Kept as a String, so any identifier text passes through unchanged, including leading zeros.
    ''' </summary>
    Public Property GamePk() As String
        Get
            Return _GPK_
        End Get
        Set(ByVal value As String)
            _GPK_ = value
        End Set
    End Property
    ''' <summary>
    ''' Slots 1 to 4 are plain independent fields, not a collection, so a fifth slot needs a new
    ''' field and property. No code here ties OTS_LeagueID_n to OTS_TeamID_n.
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
End Class
