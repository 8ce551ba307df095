''' <summary>
''' Holds two names, a location string and two action counts, each behind a get/set property that
''' stores or returns its private field unchanged, with no checks or side effects.
''' </summary>
Public Class UndoActionData

    ''' <summary>
    ''' Until their properties are set, these string fields read back as Nothing rather than an
    ''' empty string.
    ''' </summary>
    Private _WorkbookName As String
    Private _WorksheetName As String
    Private _LastIdentifierLoc As String

    ''' <summary>
    ''' The two counts start at zero and are set independently: nothing here keeps
    ''' CurrentActionNumber within zero to TotalActions.
    ''' </summary>
    Private _TotalActions As Integer
    Private _CurrentActionNumber As Integer


    Public Property WorkbookName() As String
        Get
            Return _WorkbookName
        End Get
        Set(ByVal value As String)
            _WorkbookName = value
        End Set
    End Property

    Public Property WorksheetName() As String
        Get
            Return _WorksheetName
        End Get
        Set(ByVal value As String)
            _WorksheetName = value
        End Set
    End Property

    Public Property LastIdentifierLoc() As String
        Get
            Return _LastIdentifierLoc
        End Get
        Set(ByVal value As String)
            _LastIdentifierLoc = value
        End Set
    End Property

    Public Property TotalActions() As Integer
        Get
            Return _TotalActions
        End Get
        Set(ByVal value As Integer)
            _TotalActions = value
        End Set
    End Property

    Public Property CurrentActionNumber() As Integer
        Get
            Return _CurrentActionNumber
        End Get
        Set(ByVal value As Integer)
            _CurrentActionNumber = value
        End Set
    End Property
End Class
