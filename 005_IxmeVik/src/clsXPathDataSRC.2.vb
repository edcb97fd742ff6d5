Imports Newtonsoft.Json

''' <summary>
''' Settings for one data source: a JSON flag, a description, home and guest roster XPaths with the
''' attribute that names each player, the chosen players, results-table defaults, and one
''' clsXPathVBL per extracted variable. For serializers that honour &lt;Serializable&gt;, such as
''' BinaryFormatter, the private fields are what gets stored, so renaming them changes the stored
''' form.
''' </summary>
<Serializable()> Public Class clsXPathDataSRC
    Private myDSJSON As Boolean = False
    Private myDSDesc As String = ""
    Private mySelectedHomePLayer As String = ""
    Private myHomeRosterXPath As String = ""
    ''' <summary>
    ''' Both name attributes default to "name". The results table defaults to 10 rows and a hold
    ''' time of 5.
    ''' </summary>
    Private myHomeRosterNameAttribute As String = "name"
    Private mySelectedGuestPLayer As String = ""
    Private myGuestRosterXPath As String = ""
    Private myGuestRosterNameAttribute As String = "name"
    Private myRowsInResultsTable As Integer = 10
    Private myResultsTableTime As Integer = 5

    ''' <summary>
    ''' Nothing until assigned, so the array must be created before it is indexed.
    ''' </summary>
    Public XPathVBL() As clsXPathVBL

    ''' <summary>
    ''' Describes how one variable is pulled from the source: where it comes from (XPath and
    ''' attribute), its description and default value, and text options such as camel case, a format
    ''' string, trimming zeros, a null replacement and isolating the first or last name. These
    ''' options are only stored here; this class applies none of them.
    ''' </summary>
    <Serializable()> Public Class clsXPathVBL
        Private myColumnResult As Boolean = False
        Private myIsPLayerStat As Boolean = False
        Private myCamelCase As Boolean = False
        Private mySFormat As String = ""
        Private myXPathSRC As String = ""
        Private myXPathAtt As String = ""
        Private myVBLDesc As String = ""
        Private myDefaultVal As String = ""
        Private myTrimZeros As Boolean = False
        Private sReplaceNullWith As String = ""
        Private myLastName As Boolean = False
        Private myFirstName As Boolean = False

        Public Property VBL_isColumnResult() As Boolean
            Get
                Return myColumnResult
            End Get
            Set(ByVal Value As Boolean)
                myColumnResult = Value
            End Set
        End Property
        Public Property VBL_isPlayerStat() As Boolean
            Get
                Return myIsPLayerStat
            End Get
            Set(ByVal Value As Boolean)
                myIsPLayerStat = Value
            End Set
        End Property
        Public Property VBL_ConvertToCamelCase() As Boolean
            Get
                Return myCamelCase
            End Get
            Set(ByVal Value As Boolean)
                myCamelCase = Value
            End Set
        End Property
        Public Property VBL_FormatStringAs() As String
            Get
                Return mySFormat
            End Get
            Set(ByVal Value As String)
                mySFormat = Value
            End Set
        End Property


        Public Property VBLXPathSRC() As String
            Get
                ' The field starts as "" and the setter rejects Nothing, so this getter never
                ' meets a null.
                Return myXPathSRC.ToString
            End Get
            Set(ByVal Value As String)
                ' An empty string or Nothing (VB's = treats them alike) is ignored, so once set
                ' this value cannot be cleared through the property. VBLXPathAttribute, VBLDesc
                ' and DataSRCDescription behave the same way.
                If Value = "" Then
                    Exit Property
                End If
                myXPathSRC = Value
            End Set
        End Property
        Public Property VBLXPathAttribute() As String
            Get
                Return myXPathAtt.ToString

            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    Exit Property
                End If
                myXPathAtt = Value
            End Set
        End Property
        Public Property VBLDesc() As String
            Get
                Return myVBLDesc.ToString
            End Get
            Set(ByVal Value As String)
                If Value = "" Then
                    Exit Property
                End If
                myVBLDesc = Value
            End Set
        End Property
        Public Property VBLDefaultValue() As String
            Get
                Return myDefaultVal
            End Get
            Set(ByVal Value As String)

                ' Unlike the path and description setters, this one accepts an empty string.
                myDefaultVal = Value
            End Set
        End Property
        Public Property TrimLeadingZeros() As Boolean
            Get
                Return myTrimZeros
            End Get
            Set(ByVal Value As Boolean)
                myTrimZeros = Value
            End Set
        End Property
        Public Property ReplaceNullStringWith() As String
            Get
                Return sReplaceNullWith
            End Get
            Set(ByVal Value As String)
                sReplaceNullWith = Value
            End Set
        End Property
        Public Property Isolate_LastNAME() As Boolean
            Get
                Return myLastName
            End Get
            Set(ByVal Value As Boolean)
                myLastName = Value
            End Set
        End Property
        Public Property Isolate_FirstNAME() As Boolean
            Get
                Return myFirstName
            End Get
            Set(ByVal Value As Boolean)
                myFirstName = Value
            End Set
        End Property


    End Class
    Public Property DataSRC_TypeJSON() As Boolean
        Get
            Return myDSJSON
        End Get
        Set(ByVal Value As Boolean)
            myDSJSON = Value
        End Set
    End Property
    Public Property DataSRCDescription() As String
        Get
            Return myDSDesc.ToString

        End Get
        Set(ByVal Value As String)
            If Value = "" Then
                Exit Property
            End If
            myDSDesc = Value
        End Set
    End Property
    Public Property SelectedPlayer_HOME() As String
        Get
            Return mySelectedHomePLayer
        End Get
        Set(ByVal Value As String)
            mySelectedHomePLayer = Value
        End Set
    End Property
    Public Property HomeRoster_XPath() As String
        Get
            Return myHomeRosterXPath
        End Get
        Set(ByVal Value As String)
            myHomeRosterXPath = Value
        End Set
    End Property

    Public Property HomeRoster_NameAttribute() As String
        Get
            Return myHomeRosterNameAttribute
        End Get
        Set(ByVal Value As String)
            myHomeRosterNameAttribute = Value
        End Set
    End Property

    Public Property SelectedPlayer_GUEST() As String
        Get
            Return mySelectedGuestPLayer
        End Get
        Set(ByVal Value As String)
            mySelectedGuestPLayer = Value
        End Set
    End Property
    Public Property GuestRoster_XPath() As String
        Get
            Return myGuestRosterXPath
        End Get
        Set(ByVal Value As String)
            myGuestRosterXPath = Value
        End Set
    End Property

    Public Property GuestRoster_NameAttribute() As String
        Get
            Return myGuestRosterNameAttribute
        End Get
        Set(ByVal Value As String)
            myGuestRosterNameAttribute = Value
        End Set
    End Property
    Public Property DefaultNumberOfRowsInResultsTable() As Integer
        Get
            Return myRowsInResultsTable
        End Get
        Set(ByVal Value As Integer)
            myRowsInResultsTable = Value
        End Set
    End Property
    Public Property DefaultHoldTimeRowsInResultsTable() As Integer
        Get
            Return myResultsTableTime
        End Get
        Set(ByVal Value As Integer)
            ' Capped at 30 with no lower bound: 45 is stored as 30, while -5 is kept as -5.
            If Value > 30 Then
                Value = 30
            End If
            myResultsTableTime = Value
        End Set
    End Property
End Class
