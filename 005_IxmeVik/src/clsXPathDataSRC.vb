' Holds the settings for one data source: a JSON flag, a description, home and guest roster XPath
' queries with the attribute that carries a player name, the selected player on each side,
' results-table defaults and an array of nested variable definitions. Each variable pairs an XPath
' source and attribute with output options such as a format string, zero trimming, null
' replacement and first- or last-name isolation. The classes only store and lightly check values;
' nothing here runs a query. Both classes are marked Serializable and have public parameterless
' constructors, so the whole tree can be saved and rebuilt.
Imports System.Xml.XPath

<Serializable()> Public Class clsXPathDataSRC

    ''' <summary>
    ''' The Serializable attribute lets runtime formatters save these private fields by name, so
    ''' renaming one changes what saved data must contain.
    ''' </summary>
    Dim myDSJSON As Boolean = False
    Dim myDSDesc As String = ""
    Dim mySelectedHomePLayer As String = ""
    Dim myHomeRosterXPath As String = ""
    ''' <summary>
    ''' Both name attributes default to "name" until replaced.
    ''' </summary>
    Dim myHomeRosterNameAttribute As String = "name"
    Dim mySelectedGuestPLayer As String = ""
    Dim myGuestRosterXPath As String = ""
    Dim myGuestRosterNameAttribute As String = "name"
    ''' <summary>
    ''' Ten rows and a hold time of 5 apply until the setters run. Neither setter rejects zero or
    ''' negative values.
    ''' </summary>
    Dim myRowsInResultsTable As Integer = 10
    Dim myResultsTableTime As Integer = 5
    ''' <summary>
    ''' This is a public array field, not a property, and it stays Nothing until assigned, so
    ''' indexing it or looping over it first would throw.
    ''' </summary>
    Public XPathVBL() As clsXPathVBL
    '=========================================================================
    Public Property DataSRC_TypeJSON() As Boolean
        Get
            Return myDSJSON
        End Get
        Set(ByVal bJSON As Boolean)
            myDSJSON = bJSON
        End Set
    End Property

    Public Property DataSRCDescription() As String
        Get
            Return myDSDesc.ToString
        End Get
        Set(ByVal sDesc As String)
            ' VB compares Nothing as equal to "", so this ignores both. The field therefore never
            ' becomes Nothing, ToString above cannot fail, and a set description cannot be cleared
            ' back to empty.
            If sDesc <> "" Then myDSDesc = sDesc
        End Set
    End Property
    '=========================================================================
    Public Property SelectedPlayer_HOME() As String
        Get
            Return mySelectedHomePLayer
        End Get
        Set(ByVal sID As String)
            ' Player IDs and roster settings take any value, including "" and Nothing, unlike the
            ' description.
            mySelectedHomePLayer = sID
        End Set
    End Property
    Public Property HomeRoster_XPath() As String
        Get
            Return myHomeRosterXPath
        End Get
        Set(ByVal sPath As String)
            myHomeRosterXPath = sPath
        End Set
    End Property
    Public Property HomeRoster_NameAttribute() As String
        Get
            Return myHomeRosterNameAttribute
        End Get
        Set(ByVal sPath As String)
            myHomeRosterNameAttribute = sPath
        End Set
    End Property
    '=======================================================================
    Public Property SelectedPlayer_GUEST() As String
        Get
            Return mySelectedGuestPLayer
        End Get
        Set(ByVal sID As String)
            mySelectedGuestPLayer = sID
        End Set
    End Property
    Public Property GuestRoster_XPath() As String
        Get
            Return myGuestRosterXPath
        End Get
        Set(ByVal sPath As String)
            myGuestRosterXPath = sPath
        End Set
    End Property
    Public Property GuestRoster_NameAttribute() As String
        Get
            Return myGuestRosterNameAttribute
        End Get
        Set(ByVal sPath As String)
            myGuestRosterNameAttribute = sPath
        End Set
    End Property
    '=======================================================================
    Public Property DefaultNumberOfRowsInResultsTable() As Integer
        Get
            Return myRowsInResultsTable
        End Get
        Set(ByVal iValue As Integer)
            myRowsInResultsTable = iValue
        End Set
    End Property


    Public Property DefaultHoldTimeRowsInResultsTable() As Integer
        Get
            Return myResultsTableTime
        End Get
        Set(ByVal iValue As Integer)
            ' Caps the hold time at 30 with no lower limit: 45 becomes 30, while 0 or -5 are kept
            ' as given.
            If iValue > 30 Then iValue = 30
            myResultsTableTime = iValue
        End Set
    End Property

    '###################################################################
    '###################################################################
    <Serializable()> Public Class clsXPathVBL
        ''' <summary>
        ''' Every flag starts False and every string starts empty, so a new variable applies no
        ''' formatting until configured.
        ''' </summary>
        Dim myColumnResult As Boolean = False
        Dim myIsPLayerStat As Boolean = False
        Dim myCamelCase As Boolean = False
        Dim mySFormat As String = ""
        Dim myXPathSRC As String = ""
        Dim myXPathAtt As String = ""
        Dim myVBLDesc As String = ""
        Dim myDefaultVal As String = ""
        Dim myTrimZeros As Boolean = False
        Dim sReplaceNullWith As String = ""
        Dim myLastName As Boolean = False
        Dim myFirstName As Boolean = False
        '=============================================================
        Public Property VBL_isColumnResult() As Boolean
            Get
                Return myColumnResult
            End Get
            Set(ByVal bVal As Boolean)
                myColumnResult = bVal
            End Set
        End Property
        '====================================================================
        Public Property VBL_isPlayerStat() As Boolean
            Get
                Return myIsPLayerStat
            End Get
            Set(ByVal bVal As Boolean)
                myIsPLayerStat = bVal
            End Set
        End Property
        '====================================================================
        Public Property VBL_ConvertToCamelCase() As Boolean
            Get
                Return myCamelCase
            End Get
            Set(ByVal bVal As Boolean)
                myCamelCase = bVal
            End Set
        End Property
        '====================================================================
        Public Property VBL_FormatStringAs() As String
            Get
                Return mySFormat
            End Get
            Set(ByVal sVal As String)
                mySFormat = sVal
            End Set
        End Property
        '=====================================================
        Public Property VBLXPathSRC() As String
            Get
                Return myXPathSRC.ToString
            End Get
            Set(ByVal sPath As String)
                ' This follows the description's rule: "" or Nothing is ignored, so the XPath
                ' source, attribute and description keep their last non-empty value.
                If sPath <> "" Then myXPathSRC = sPath
            End Set
        End Property
        '=====================================================
        Public Property VBLXPathAttribute() As String
            Get
                Return myXPathAtt.ToString
            End Get
            Set(ByVal sPath As String)
                If sPath <> "" Then myXPathAtt = sPath
            End Set
        End Property
        '=====================================================
        Public Property VBLDesc() As String
            Get
                Return myVBLDesc.ToString
            End Get
            Set(ByVal sPath As String)
                If sPath <> "" Then myVBLDesc = sPath
            End Set
        End Property
        '########################################################
        Public Property VBLDefaultValue() As String
            Get
                Return myDefaultVal
            End Get
            Set(ByVal svalue As String)
                ' The default value and the null replacement accept "" and Nothing, so either can
                ' be cleared.
                myDefaultVal = svalue
            End Set
        End Property
        '####################################################
        Public Property TrimLeadingZeros() As Boolean
            Get
                Return myTrimZeros
            End Get
            Set(ByVal svalue As Boolean)
                myTrimZeros = svalue
            End Set
        End Property
        '############################################################
        Public Property ReplaceNullStringWith() As String
            Get
                Return sReplaceNullWith
            End Get
            Set(ByVal svalue As String)
                sReplaceNullWith = svalue
            End Set
        End Property


        ''' <summary>
        ''' The two isolate flags are independent, and nothing here stops both from being True at
        ''' once.
        ''' </summary>
        Public Property Isolate_LastNAME() As Boolean
            Get
                Return myLastName
            End Get
            Set(ByVal svalue As Boolean)
                myLastName = svalue
            End Set
        End Property
        Public Property Isolate_FirstNAME() As Boolean
            Get
                Return myFirstName
            End Get
            Set(ByVal svalue As Boolean)
                myFirstName = svalue
            End Set
        End Property

        ''' <summary>
        ''' The empty constructor keeps a public parameterless constructor, which the XML serializer
        ''' requires for any type it creates.
        ''' </summary>
        Public Sub New()

        End Sub

        '###################################################################
    End Class

    Public Sub New()

    End Sub

End Class
