''' <summary>
''' Holds the settings of a data request as a mutable object: feed name, LastIdentifierLoc, the
''' selected field IDs, names and headers as strings, whether the index list runs by columns or
''' rows, two range-override flags, heading and formatting choices, and a feed table. The full
''' constructor copies each argument into its field, and every property is a plain get and set over
''' one field. The DataFormating property reads and writes _DataFormatting.
''' </summary>
Public Class LastRequest

#Region " Enumerations "

    ''' <summary>
    ''' The members start at 1, so a LastRequest made with the empty constructor holds 0 here, which
    ''' matches neither member.
    ''' </summary>
    Enum IndexListStyles
        Columns = 1
        Rows = 2
    End Enum

#End Region

#Region " Declarations "

    ''' <summary>
    ''' The string fields start as "", so their properties return Nothing only after a caller
    ''' assigns Nothing.
    ''' </summary>
    Private _DataFeed As String = ""
    Private _LastIdentifierLoc As String = ""
    Private _SelectedFieldIDs As String = ""
    Private _SelectedFieldNames As String = ""
    Private _SelectedFieldHeaders As String = ""
    Private _IndexListStyle As IndexListStyles
    ''' <summary>
    ''' Kept separately from RangeOverride; nothing in this class stops both from being True
    ''' together.
    ''' </summary>
    Private _NoRangeOverride As Boolean
    Private _RangeOverride As Boolean
    Private _ShowHeadings As Boolean
    Private _DataFormatting As Boolean
    ''' <summary>
    ''' Holds the reference passed in, so changes to that DataTable elsewhere show through
    ''' DataFeeds.
    ''' </summary>
    Private _dataFeeds As DataTable = Nothing

#End Region

#Region " Constructors "

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Arguments are stored in the same order as the fields; ShowHeadings and DataFormatting come
    ''' after the two override flags.
    ''' </summary>
    Public Sub New(ByVal DataFeed As String, ByVal LastIdentifierLoc As String, ByVal SelectedFieldIDs As String, ByVal SelectedFieldNames As String, _
                   ByVal SelectedFieldHeaders As String, ByVal IndexListStyle As LastRequest.IndexListStyles, ByVal NoRangeOverride As Boolean, _
                   ByVal RangeOverride As Boolean, ByVal ShowHeadings As Boolean, ByVal DataFormatting As Boolean, ByVal DataFeeds As DataTable)

        _DataFeed = DataFeed
        _LastIdentifierLoc = LastIdentifierLoc
        _SelectedFieldIDs = SelectedFieldIDs
        _SelectedFieldNames = SelectedFieldNames
        _SelectedFieldHeaders = SelectedFieldHeaders
        _IndexListStyle = IndexListStyle
        _NoRangeOverride = NoRangeOverride
        _RangeOverride = RangeOverride
        _ShowHeadings = ShowHeadings
        _DataFormatting = DataFormatting
        _dataFeeds = DataFeeds

    End Sub

#End Region

#Region " Properties "

    Public Property DataFeed As String
        Get
            Return _DataFeed
        End Get
        Set(ByVal value As String)
            _DataFeed = value
        End Set
    End Property

    Public Property LastIdentifierLoc As String
        Get
            Return _LastIdentifierLoc
        End Get
        Set(ByVal value As String)
            _LastIdentifierLoc = value
        End Set
    End Property

    Public Property SelectedFieldIDs As String
        Get
            Return _SelectedFieldIDs
        End Get
        Set(ByVal value As String)
            _SelectedFieldIDs = value
        End Set
    End Property

    Public Property SelectedFieldNames As String
        Get
            Return _SelectedFieldNames
        End Get
        Set(ByVal value As String)
            _SelectedFieldNames = value
        End Set
    End Property

    Public Property SelectedFieldHeaders As String
        Get
            Return _SelectedFieldHeaders
        End Get
        Set(ByVal value As String)
            _SelectedFieldHeaders = value
        End Set
    End Property

    Public Property IndexListStyle As LastRequest.IndexListStyles
        Get
            Return _IndexListStyle
        End Get
        Set(ByVal value As LastRequest.IndexListStyles)
            _IndexListStyle = value
        End Set
    End Property

    Public Property NoRangeOverride As Boolean
        Get
            Return _NoRangeOverride
        End Get
        Set(ByVal value As Boolean)
            _NoRangeOverride = value
        End Set
    End Property

    Public Property RangeOverride As Boolean
        Get
            Return _RangeOverride
        End Get
        Set(ByVal value As Boolean)
            _RangeOverride = value
        End Set
    End Property

    Public Property ShowHeadings As Boolean
        Get
            Return _ShowHeadings
        End Get
        Set(ByVal value As Boolean)
            _ShowHeadings = value
        End Set
    End Property

    Public Property DataFormating As Boolean
        Get
            Return _DataFormatting
        End Get
        Set(ByVal value As Boolean)
            _DataFormatting = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same DataTable instance that was stored, not a copy.
    ''' </summary>
    Public Property DataFeeds As DataTable
        Get
            Return _dataFeeds
        End Get
        Set(ByVal value As DataTable)
            _dataFeeds = value
        End Set
    End Property

#End Region

End Class
