''' <summary>
''' Holds the settings gathered for one conversion run: a connection string, a database file path
''' and four on/off flags. Each property only reads or writes its backing field, with no checks, so
''' an empty or Nothing value is stored as given. The frmAccessData form sets AccessPath both from
''' its file dialog and from every edit of its text box.
''' </summary>
Public Class ConvertToSQL

#Region "Variables"
    Private m_ConnectionString As String
    Private m_AccessPath As String
    ''' <summary>
    ''' The four flags start as False until they are set through their properties.
    ''' </summary>
    Private b_VisitInfo As Boolean
    Private b_Settings As Boolean
    Private b_Fields As Boolean
    Private b_Searches As Boolean
#End Region

#Region "Properties"

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' This is set on every edit of the path box, so it can hold a partial or empty path; the form
    ''' only requires the box to be non-empty before enabling Next.
    ''' </summary>
    Public Property AccessPath() As String
        Get
            Return m_AccessPath
        End Get
        Set(ByVal value As String)
            m_AccessPath = value
        End Set
    End Property

    Public Property VisitInfo() As Boolean
        Get
            Return b_VisitInfo
        End Get
        Set(ByVal value As Boolean)
            b_VisitInfo = value
        End Set
    End Property

    Public Property Settings() As Boolean
        Get
            Return b_Settings
        End Get
        Set(ByVal value As Boolean)
            b_Settings = value
        End Set
    End Property

    Public Property Fields() As Boolean
        Get
            Return b_Fields
        End Get
        Set(ByVal value As Boolean)
            b_Fields = value
        End Set
    End Property

    Public Property Searches() As Boolean
        Get
            Return b_Searches
        End Get
        Set(ByVal value As Boolean)
            b_Searches = value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Plain data holder with public fields and no behavior; string fields start as Nothing and Integer
''' fields as zero until assigned.
''' </summary>
Public Class AccessField
    Public InUse As Integer
    Public Obligatory As Integer
    Public Administration As Integer
    Public Employee As Integer
    Public DisplayOrder As Integer
    Public Caption As String
    Public HelpText As String
    Public DefaultText As String
    Public Lng2Caption As String
    Public Lng2HelpText As String
    Public Lng2Default As String
    Public FieldType As Integer
    Public ListMode As Integer
    Public ListText As String
    Public ListFile As String
    Public ListFileFields As String
    Public ListFileFieldSep As String
    Public ListFileFieldStart As String
    Public StoreIndex As Integer
    Public value As String
    Public FieldName As String
    ''' <summary>
    ''' Stays Nothing unless a caller creates the Collection, since nothing here creates it.
    ''' </summary>
    Public colOptions As Collection
End Class
