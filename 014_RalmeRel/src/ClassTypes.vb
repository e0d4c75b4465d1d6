''' <summary>
''' Declares plain data-holder classes. Each one is a set of private backing fields exposed through
''' read/write properties, and no getter or setter validates, converts or derives anything. A value
''' goes in exactly as assigned and comes back unchanged, so every format, range and relation
''' between fields is left to the code that fills and reads these objects. Most fields are Strings,
''' and a few classes use Integer, Long, Boolean or DateTime. No class here refers to another,
''' shares state, or needs its properties set in any order, and each new instance starts with its
''' type defaults.
''' </summary>
Public Class ClassTypes

End Class

''' <summary>
''' Pairs a text result with a Boolean result. The two are stored separately, so assigning
''' ResultBool leaves ResultString as it was, and the reverse is also true. A new instance reads
''' back Nothing and False until each property is assigned.
''' </summary>
Public Class ResultInformation
    Private _ResultString As String
    ''' <summary>
    ''' Boolean defaults to False, so a reader cannot tell an unset flag from one that was
    ''' explicitly set to False.
    ''' </summary>
    Private _ResultBool As Boolean
    Public Property ResultString() As String
        Get
            Return _ResultString
        End Get
        Set(ByVal value As String)
            _ResultString = value
        End Set
    End Property
    Public Property ResultBool() As Boolean
        Get
            Return _ResultBool
        End Get
        Set(ByVal value As Boolean)
            _ResultBool = value
        End Set
    End Property
End Class

''' <summary>
''' Holds one row as eleven String fields with no typed conversion, so StartTime, EndTime,
''' NumberOfRecords, TotalReadTime and SeqNo keep whatever text was assigned. Arithmetic or numeric
''' ordering needs the caller to parse them first. Compared as strings, character by character, "10"
''' sorts before "9".
''' </summary>
Public Class SqlEvtLogRow
    Private _ID As String
    Private _StartTime As String
    Private _EndTime As String
    Private _EventType As String
    Private _Descr As String
    Private _Status As String
    Private _ServerType As String
    Private _ReadInterval As String
    Private _NumberOfRecords As String
    Private _TotalReadTime As String
    Private _SeqNo As String

    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property
    ''' <summary>
    ''' No check ties StartTime to EndTime, so an EndTime earlier than StartTime is stored as given,
    ''' and both may be Nothing.
    ''' </summary>
    Public Property StartTime() As String
        Get
            Return _StartTime
        End Get
        Set(ByVal value As String)
            _StartTime = value
        End Set
    End Property
    Public Property EndTime() As String
        Get
            Return _EndTime
        End Get
        Set(ByVal value As String)
            _EndTime = value
        End Set
    End Property
    Public Property EventType() As String
        Get
            Return _EventType
        End Get
        Set(ByVal value As String)
            _EventType = value
        End Set
    End Property
    Public Property Descr() As String
        Get
            Return _Descr
        End Get
        Set(ByVal value As String)
            _Descr = value
        End Set
    End Property
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
    Public Property ServerType() As String
        Get
            Return _ServerType
        End Get
        Set(ByVal value As String)
            _ServerType = value
        End Set
    End Property
    Public Property ReadInterval() As String
        Get
            Return _ReadInterval
        End Get
        Set(ByVal value As String)
            _ReadInterval = value
        End Set
    End Property
    ''' <summary>
    ''' This is text: Integer.Parse on an unset value throws ArgumentNullException for Nothing and
    ''' FormatException for an empty string, so readers that convert it must handle both.
    ''' </summary>
    Public Property NumberOfRecords() As String
        Get
            Return _NumberOfRecords
        End Get
        Set(ByVal value As String)
            _NumberOfRecords = value
        End Set
    End Property
    Public Property TotalReadTime() As String
        Get
            Return _TotalReadTime
        End Get
        Set(ByVal value As String)
            _TotalReadTime = value
        End Set
    End Property
    ''' <summary>
    ''' SeqNo is a String here but a Long in SqlLogValue, so moving a value between the two classes
    ''' needs an explicit conversion. A string such as "0042" also loses its leading zeros when
    ''' parsed, becoming 42.
    ''' </summary>
    Public Property SeqNo() As String
        Get
            Return _SeqNo
        End Get
        Set(ByVal value As String)
            _SeqNo = value
        End Set
    End Property

End Class

''' <summary>
''' Carries seven String fields for one event row. DateTimeStamp is text rather than DateTime, so
''' its format is whatever the assigning code supplied. Sorting rows by it as strings only follows
''' time order when every value uses the same fixed-width layout with the largest unit first.
''' </summary>
Public Class SqlEvtRow
    Private _DateTimeStamp As String
    Private _Type As String
    Private _SeqNo As String
    Private _OriginatedDevice As String
    Private _OriginalSeqNo As String
    Private _SystemEventId As String
    Private _UserName As String
    Public Property DateTimeStamp() As String
        Get
            Return _DateTimeStamp
        End Get
        Set(ByVal value As String)
            _DateTimeStamp = value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property
    Public Property SeqNo() As String
        Get
            Return _SeqNo
        End Get
        Set(ByVal value As String)
            _SeqNo = value
        End Set
    End Property
    Public Property OriginatedDevice() As String
        Get
            Return _OriginatedDevice
        End Get
        Set(ByVal value As String)
            _OriginatedDevice = value
        End Set
    End Property
    ''' <summary>
    ''' OriginalSeqNo is stored apart from SeqNo, and nothing here copies one into the other or
    ''' keeps them equal, so both must be set by the caller.
    ''' </summary>
    Public Property OriginalSeqNo() As String
        Get
            Return _OriginalSeqNo
        End Get
        Set(ByVal value As String)
            _OriginalSeqNo = value
        End Set
    End Property
    Public Property SystemEventId() As String
        Get
            Return _SystemEventId
        End Get
        Set(ByVal value As String)
            _SystemEventId = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given, with no trimming or case folding, so "Admin" and "admin" stay different
    ''' values under the default binary string comparison.
    ''' </summary>
    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
End Class

''' <summary>
''' Mixes two Integer fields, Count and Priority, with String fields. Both Integers default to 0, so
''' an unset Count reads the same as a genuine count of zero. FirstEvent and LastEvent are text and
''' are never compared or ordered by this class.
''' </summary>
Public Class SqlAlrEvtCount
    Private _Count As Integer
    Private _SystemPath As String
    Private _Guid As String
    Private _Priority As Integer
    Private _AlarmText As String
    Private _FirstEvent As String
    Private _LastEvent As String
    ''' <summary>
    ''' Int32 holds at most 2,147,483,647, and incrementing past that throws OverflowException under
    ''' Visual Basic's default checked integer arithmetic.
    ''' </summary>
    Public Property Count() As Integer
        Get
            Return _Count
        End Get
        Set(ByVal value As Integer)
            _Count = value
        End Set
    End Property
    Public Property SystemPath() As String
        Get
            Return _SystemPath
        End Get
        Set(ByVal value As String)
            _SystemPath = value
        End Set
    End Property
    ''' <summary>
    ''' This holds text rather than a System.Guid value, so two spellings of the same identifier
    ''' that differ only in letter case or surrounding braces are different strings under the
    ''' default binary comparison.
    ''' </summary>
    Public Property Guid() As String
        Get
            Return _Guid
        End Get
        Set(ByVal value As String)
            _Guid = value
        End Set
    End Property
    ''' <summary>
    ''' Any Integer is accepted, negative values included, because no range is enforced by the
    ''' setter.
    ''' </summary>
    Public Property Priority() As Integer
        Get
            Return _Priority
        End Get
        Set(ByVal value As Integer)
            _Priority = value
        End Set
    End Property
    Public Property AlarmText() As String
        Get
            Return _AlarmText
        End Get
        Set(ByVal value As String)
            _AlarmText = value
        End Set
    End Property
    Public Property FirstEvent() As String
        Get
            Return _FirstEvent
        End Get
        Set(ByVal value As String)
            _FirstEvent = value
        End Set
    End Property
    Public Property LastEvent() As String
        Get
            Return _LastEvent
        End Get
        Set(ByVal value As String)
            _LastEvent = value
        End Set
    End Property
End Class

''' <summary>
''' Eleven String fields describe one entity. Ports and the address are text, so turning HTTPPort,
''' HTTPSPort or TCPPort into a number is left to the caller; Integer.Parse("443") gives 443, and
''' non-numeric text throws FormatException. No setter checks that a value is numeric or within the
''' valid port range.
''' </summary>
Public Class SqlServerEntities
    Private _Guid As String
    Private _Type As String
    Private _Name As String
    Private _LastMod As String
    Private _Path As String
    Private _HTTPPort As String
    Private _HTTPSPort As String
    Private _TCPPort As String
    Private _IPAddress As String
    Private _OIFlags As String
    Private _OS As String

    Public Property Guid() As String
        Get
            Return _Guid
        End Get
        Set(ByVal value As String)
            _Guid = value
        End Set
    End Property
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property
    ''' <summary>
    ''' The brackets make this an escaped identifier, but callers still write .Name, exactly as for
    ''' the unbracketed Name properties of SqlMeter and EtLog.
    ''' </summary>
    Public Property [Name]() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    ''' <summary>
    ''' LastMod is text, so ordering entities by it as strings only matches time order when every
    ''' value shares one fixed-width format.
    ''' </summary>
    Public Property LastMod() As String
        Get
            Return _LastMod
        End Get
        Set(ByVal value As String)
            _LastMod = value
        End Set
    End Property
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property
    Public Property HTTPPort() As String
        Get
            Return _HTTPPort
        End Get
        Set(ByVal value As String)
            _HTTPPort = value
        End Set
    End Property
    Public Property HTTPSPort() As String
        Get
            Return _HTTPSPort
        End Get
        Set(ByVal value As String)
            _HTTPSPort = value
        End Set
    End Property
    Public Property TCPPort() As String
        Get
            Return _TCPPort
        End Get
        Set(ByVal value As String)
            _TCPPort = value
        End Set
    End Property
    Public Property IPAddress() As String
        Get
            Return _IPAddress
        End Get
        Set(ByVal value As String)
            _IPAddress = value
        End Set
    End Property
    Public Property OIFlags() As String
        Get
            Return _OIFlags
        End Get
        Set(ByVal value As String)
            _OIFlags = value
        End Set
    End Property
    Public Property OS() As String
        Get
            Return _OS
        End Get
        Set(ByVal value As String)
            _OS = value
        End Set
    End Property

End Class

''' <summary>
''' The three members whose names start with "is" are Strings, not Booleans, so they hold whatever
''' text is assigned. CBool accepts "True", "False" or a numeric string, where "1" gives True and
''' "0" gives False, and throws InvalidCastException on other text such as "yes". A value of Nothing
''' converts to False.
''' </summary>
Public Class SqlReportGroup
    Private _ID As String
    Private _UserReportName As String
    Private _SSRSReportLink As String
    Private _isDashBoard As String
    Private _isSystemOwned As String
    Private _isWinEsLinked As String

    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property
    Public Property UserReportName() As String
        Get
            Return _UserReportName
        End Get
        Set(ByVal value As String)
            _UserReportName = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as any text, and nothing here checks that it is well formed or reachable.
    ''' </summary>
    Public Property SSRSReportLink() As String
        Get
            Return _SSRSReportLink
        End Get
        Set(ByVal value As String)
            _SSRSReportLink = value
        End Set
    End Property
    Public Property isDashBoard() As String
        Get
            Return _isDashBoard
        End Get
        Set(ByVal value As String)
            _isDashBoard = value
        End Set
    End Property
    Public Property isSystemOwned() As String
        Get
            Return _isSystemOwned
        End Get
        Set(ByVal value As String)
            _isSystemOwned = value
        End Set
    End Property
    Public Property isWinEsLinked() As String
        Get
            Return _isWinEsLinked
        End Get
        Set(ByVal value As String)
            _isWinEsLinked = value
        End Set
    End Property
End Class

''' <summary>
''' Five String fields for one reading. RecordDate and Reading stay text, so parsing Reading depends
''' on culture. Double.Parse("1.5") gives 1.5 under a culture that uses a period as the decimal
''' separator, but gives a different value or an error under one that uses a comma.
''' </summary>
Public Class SqlDataEntity
    Private _DataID As String
    Private _EntityID As String
    Private _RecordDate As String
    Private _Reading As String
    Private _EntityType As String

    Public Property DataID() As String
        Get
            Return _DataID
        End Get
        Set(ByVal value As String)
            _DataID = value
        End Set
    End Property
    ''' <summary>
    ''' EntityID and DataID are independent strings, and nothing here links an EntityID to any other
    ''' object's identifier.
    ''' </summary>
    Public Property EntityID() As String
        Get
            Return _EntityID
        End Get
        Set(ByVal value As String)
            _EntityID = value
        End Set
    End Property
    Public Property RecordDate() As String
        Get
            Return _RecordDate
        End Get
        Set(ByVal value As String)
            _RecordDate = value
        End Set
    End Property
    Public Property Reading() As String
        Get
            Return _Reading
        End Get
        Set(ByVal value As String)
            _Reading = value
        End Set
    End Property
    Public Property EntityType() As String
        Get
            Return _EntityType
        End Get
        Set(ByVal value As String)
            _EntityType = value
        End Set
    End Property

End Class

''' <summary>
''' Unlike the all-String row classes, DateTimeStamp, SeqNo and ParentID are value types and can
''' never hold Nothing. Assigning Nothing stores DateTime's default value or 0, which reads the same
''' as a genuine zero. FloatVALUE and OdometerValue remain Strings and are not converted.
''' </summary>
Public Class SqlLogValue
    Private _DateTimeStamp As DateTime
    Private _SeqNo As Long
    Private _FloatVALUE As String
    Private _ParentID As Long
    Private _OdometerValue As String
    Private _LoggedEntity As String

    ''' <summary>
    ''' An unset stamp reads as DateTime.MinValue, so code that sorts or filters by time sees unset
    ''' rows as the earliest possible values.
    ''' </summary>
    Public Property DateTimeStamp() As DateTime
        Get
            Return _DateTimeStamp
        End Get
        Set(ByVal value As DateTime)
            _DateTimeStamp = value
        End Set
    End Property
    ''' <summary>
    ''' A Long reaches 9,223,372,036,854,775,807, so converting it with CInt for an Integer field
    ''' such as EvtLine.EventsLastSeqNo throws OverflowException for any value above 2,147,483,647,
    ''' for example 3,000,000,000.
    ''' </summary>
    Public Property SeqNo() As Long
        Get
            Return _SeqNo
        End Get
        Set(ByVal value As Long)
            _SeqNo = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as text, so its decimal separator and precision are whatever the assigning code wrote,
    ''' with no rounding or parsing here.
    ''' </summary>
    Public Property FloatVALUE() As String
        Get
            Return _FloatVALUE
        End Get
        Set(ByVal value As String)
            _FloatVALUE = value
        End Set
    End Property
    Public Property ParentID() As Long
        Get
            Return _ParentID
        End Get
        Set(ByVal value As Long)
            _ParentID = value
        End Set
    End Property
    Public Property OdometerValue() As String
        Get
            Return _OdometerValue
        End Get
        Set(ByVal value As String)
            _OdometerValue = value
        End Set
    End Property
    Public Property LoggedEntity() As String
        Get
            Return _LoggedEntity
        End Get
        Set(ByVal value As String)
            _LoggedEntity = value
        End Set
    End Property
End Class

''' <summary>
''' Eight String fields for one meter. Because MPAN and MeterSerialNumber are text, any leading
''' zeros are kept; converting "0123" to a number would give 123. GUID and LoggedEntityGUID are
''' separate values, and nothing here ties one to the other.
''' </summary>
Public Class SqlMeter
    Private _ID As String
    Private _GUID As String
    Private _LoggedEntityGUID As String
    Private _MPAN As String
    Private _MeterSerialNumber As String
    Private _UtilityType As String
    Private _Name As String
    Private _Path As String
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property
    ''' <summary>
    ''' Visual Basic identifiers ignore case, so this GUID property is reached as meter.Guid just as
    ''' well; it is the same member.
    ''' </summary>
    Public Property GUID() As String
        Get
            Return _GUID
        End Get
        Set(ByVal value As String)
            _GUID = value
        End Set
    End Property
    Public Property LoggedEntityGUID() As String
        Get
            Return _LoggedEntityGUID
        End Get
        Set(ByVal value As String)
            _LoggedEntityGUID = value
        End Set
    End Property
    Public Property MPAN() As String
        Get
            Return _MPAN
        End Get
        Set(ByVal value As String)
            _MPAN = value
        End Set
    End Property
    Public Property MeterSerialNumber() As String
        Get
            Return _MeterSerialNumber
        End Get
        Set(ByVal value As String)
            _MeterSerialNumber = value
        End Set
    End Property
    Public Property UtilityType() As String
        Get
            Return _UtilityType
        End Get
        Set(ByVal value As String)
            _UtilityType = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property
End Class

''' <summary>
''' Holds fourteen independent Boolean flags, each False on a new instance. Setting one never clears
''' or sets another, so any combination can be True at once. A flag stays True until code assigns
''' False, so an instance reused across passes carries earlier flags forward unless each is reset or
''' a fresh instance is created.
''' </summary>
Public Class KnownErrors
    Private _SeqNoElm As Boolean
    Private _EvtReadNoObjectsReturned As Boolean
    Private _EvtRecMis As Boolean
    Private _DuplKey As Boolean
    Private _EntUpdateTimeout As Boolean
    Private _EntUpdateIdOverflow As Boolean
    Private _spInsEvtArg As Boolean
    Private _EvtReadLoop As Boolean
    Private _EtLogReadLoop As Boolean
    Private _EtLogInsertOverflow As Boolean
    Private _EtLogBulkCopy As Boolean
    Private _EvtBulkCopy As Boolean
    Private _EvtDataTruncated As Boolean
    Private _EtLogInvalidColumnData As Boolean

    Public Property SeqNoElm() As Boolean
        Get
            Return _SeqNoElm
        End Get
        Set(ByVal value As Boolean)
            _SeqNoElm = value
        End Set
    End Property
    Public Property EvtReadNoObjectsReturned() As Boolean
        Get
            Return _EvtReadNoObjectsReturned
        End Get
        Set(ByVal value As Boolean)
            _EvtReadNoObjectsReturned = value
        End Set
    End Property
    Public Property EvtRecMis() As Boolean
        Get
            Return _EvtRecMis
        End Get
        Set(ByVal value As Boolean)
            _EvtRecMis = value
        End Set
    End Property
    Public Property DuplKey() As Boolean
        Get
            Return _DuplKey
        End Get
        Set(ByVal value As Boolean)
            _DuplKey = value
        End Set
    End Property
    Public Property EntUpdateTimeout() As Boolean
        Get
            Return _EntUpdateTimeout
        End Get
        Set(ByVal value As Boolean)
            _EntUpdateTimeout = value
        End Set
    End Property
    Public Property EntUpdateIdOverflow() As Boolean
        Get
            Return _EntUpdateIdOverflow
        End Get
        Set(ByVal value As Boolean)
            _EntUpdateIdOverflow = value
        End Set
    End Property
    ''' <summary>
    ''' Because identifiers ignore case, callers may write this as SpInsEvtArg and still reach the
    ''' same property.
    ''' </summary>
    Public Property spInsEvtArg() As Boolean
        Get
            Return _spInsEvtArg
        End Get
        Set(ByVal value As Boolean)
            _spInsEvtArg = value
        End Set
    End Property
    Public Property EvtReadLoop() As Boolean
        Get
            Return _EvtReadLoop
        End Get
        Set(ByVal value As Boolean)
            _EvtReadLoop = value
        End Set
    End Property
    Public Property EtLogReadLoop() As Boolean
        Get
            Return _EtLogReadLoop
        End Get
        Set(ByVal value As Boolean)
            _EtLogReadLoop = value
        End Set
    End Property
    Public Property EtLogInsertOverflow() As Boolean
        Get
            Return _EtLogInsertOverflow
        End Get
        Set(ByVal value As Boolean)
            _EtLogInsertOverflow = value
        End Set
    End Property
    Public Property EtLogBulkCopy() As Boolean
        Get
            Return _EtLogBulkCopy
        End Get
        Set(ByVal value As Boolean)
            _EtLogBulkCopy = value
        End Set
    End Property
    Public Property EvtBulkCopy() As Boolean
        Get
            Return _EvtBulkCopy
        End Get
        Set(ByVal value As Boolean)
            _EvtBulkCopy = value
        End Set
    End Property
    Public Property EvtDataTruncated() As Boolean
        Get
            Return _EvtDataTruncated
        End Get
        Set(ByVal value As Boolean)
            _EvtDataTruncated = value
        End Set
    End Property
    Public Property EtLogInvalidColumnData() As Boolean
        Get
            Return _EtLogInvalidColumnData
        End Get
        Set(ByVal value As Boolean)
            _EtLogInvalidColumnData = value
        End Set
    End Property

End Class

''' <summary>
''' Combines a LogTime and a Type with thirteen Integer counters. TotalNoOfRecords is its own stored
''' field and is not computed from the other counters; setting Events to 5 and AlarmEvents to 2
''' leaves TotalNoOfRecords at 0 until it is assigned. Each counter is Int32, so adding past
''' 2,147,483,647 throws OverflowException under checked arithmetic.
''' </summary>
Public Class StatLine
    Private _LogTime As DateTime
    Private _Type As String
    Private _ASObjects As Integer
    Private _EventEntities As Integer
    Private _Events As Integer
    Private _AlarmEvents As Integer
    Private _GroupAccounts As Integer
    Private _LoggedEntities As Integer
    Private _LogPointEntities As Integer
    Private _LogTimeValues As Integer
    Private _ServerObjects As Integer
    Private _UserAccounts As Integer
    Private _ServerEntities As Integer
    Private _UserProfiles As Integer
    Private _TotalNoOfRecords As Integer


    ''' <summary>
    ''' Unset, this reads as DateTime.MinValue, which is distinguishable from any real log time only
    ''' by comparing against that value.
    ''' </summary>
    Public Property LogTime() As DateTime
        Get
            Return _LogTime
        End Get
        Set(ByVal value As DateTime)
            _LogTime = value
        End Set
    End Property

    ''' <summary>
    ''' Free text, not an enumeration, so any string, including Nothing, is accepted.
    ''' </summary>
    Public Property Type() As String
        Get
            Return _Type
        End Get
        Set(ByVal value As String)
            _Type = value
        End Set
    End Property
    Public Property ASObjects() As Integer
        Get
            Return _ASObjects
        End Get
        Set(ByVal value As Integer)
            _ASObjects = value
        End Set
    End Property
    Public Property EventEntities() As Integer
        Get
            Return _EventEntities
        End Get
        Set(ByVal value As Integer)
            _EventEntities = value
        End Set
    End Property
    Public Property Events() As Integer
        Get
            Return _Events
        End Get
        Set(ByVal value As Integer)
            _Events = value
        End Set
    End Property
    Public Property AlarmEvents() As Integer
        Get
            Return _AlarmEvents
        End Get
        Set(ByVal value As Integer)
            _AlarmEvents = value
        End Set
    End Property
    Public Property GroupAccounts() As Integer
        Get
            Return _GroupAccounts
        End Get
        Set(ByVal value As Integer)
            _GroupAccounts = value
        End Set
    End Property
    Public Property LoggedEntities() As Integer
        Get
            Return _LoggedEntities
        End Get
        Set(ByVal value As Integer)
            _LoggedEntities = value
        End Set
    End Property
    Public Property LogPointEntities() As Integer
        Get
            Return _LogPointEntities
        End Get
        Set(ByVal value As Integer)
            _LogPointEntities = value
        End Set
    End Property
    Public Property LogTimeValues() As Integer
        Get
            Return _LogTimeValues
        End Get
        Set(ByVal value As Integer)
            _LogTimeValues = value
        End Set
    End Property
    Public Property ServerObjects() As Integer
        Get
            Return _ServerObjects
        End Get
        Set(ByVal value As Integer)
            _ServerObjects = value
        End Set
    End Property
    Public Property UserAccounts() As Integer
        Get
            Return _UserAccounts
        End Get
        Set(ByVal value As Integer)
            _UserAccounts = value
        End Set
    End Property
    Public Property ServerEntities() As Integer
        Get
            Return _ServerEntities
        End Get
        Set(ByVal value As Integer)
            _ServerEntities = value
        End Set
    End Property
    Public Property UserProfiles() As Integer
        Get
            Return _UserProfiles
        End Get
        Set(ByVal value As Integer)
            _UserProfiles = value
        End Set
    End Property
    Public Property TotalNoOfRecords() As Integer
        Get
            Return _TotalNoOfRecords
        End Get
        Set(ByVal value As Integer)
            _TotalNoOfRecords = value
        End Set
    End Property
End Class

''' <summary>
''' Mixes DateTime, Integer and String fields, and no field is derived from another. ReturnedObjects
''' is never compared with TransferCount, so a line can record TransferCount 50 with ReturnedObjects
''' 0. LogTime and LastLogTime are separate values with no ordering enforced between them.
''' </summary>
Public Class EvtLine
    Private _LogTime As DateTime
    Private _LastLogTime As DateTime
    Private _EventsLastSeqNo As Integer
    Private _EventsLastGUID As String
    Private _FirstRecordInSource As Integer
    Private _LastRecordInSource As Integer
    Private _TransferStart As Integer
    Private _TransferCount As Integer
    Private _ReturnedObjects As Integer

    Public Property LogTime() As DateTime
        Get
            Return _LogTime
        End Get
        Set(ByVal value As DateTime)
            _LogTime = value
        End Set
    End Property
    Public Property LastLogTime() As DateTime
        Get
            Return _LastLogTime
        End Get
        Set(ByVal value As DateTime)
            _LastLogTime = value
        End Set
    End Property
    ''' <summary>
    ''' This is an Integer while SqlLogValue.SeqNo is a Long, so copying one into the other needs a
    ''' narrowing conversion that fails above 2,147,483,647.
    ''' </summary>
    Public Property EventsLastSeqNo() As Integer
        Get
            Return _EventsLastSeqNo
        End Get
        Set(ByVal value As Integer)
            _EventsLastSeqNo = value
        End Set
    End Property
    Public Property EventsLastGUID() As String
        Get
            Return _EventsLastGUID
        End Get
        Set(ByVal value As String)
            _EventsLastGUID = value
        End Set
    End Property
    Public Property FirstRecordInSource() As Integer
        Get
            Return _FirstRecordInSource
        End Get
        Set(ByVal value As Integer)
            _FirstRecordInSource = value
        End Set
    End Property
    Public Property LastRecordInSource() As Integer
        Get
            Return _LastRecordInSource
        End Get
        Set(ByVal value As Integer)
            _LastRecordInSource = value
        End Set
    End Property
    ''' <summary>
    ''' TransferStart and TransferCount are stored separately, and any end position such as 100 + 50
    ''' = 150 is worked out by whatever reads them, not here.
    ''' </summary>
    Public Property TransferStart() As Integer
        Get
            Return _TransferStart
        End Get
        Set(ByVal value As Integer)
            _TransferStart = value
        End Set
    End Property
    Public Property TransferCount() As Integer
        Get
            Return _TransferCount
        End Get
        Set(ByVal value As Integer)
            _TransferCount = value
        End Set
    End Property
    Public Property ReturnedObjects() As Integer
        Get
            Return _ReturnedObjects
        End Get
        Set(ByVal value As Integer)
            _ReturnedObjects = value
        End Set
    End Property
End Class

''' <summary>
''' FirstRecordInSource, LastRecordInSource, LastRecordInDatabase and TransferStartRecord are plain
''' Integers with no ordering enforced, so FirstRecordInSource 20 with LastRecordInSource 10 is
''' stored as given. TotalHistoricalRecords is not calculated from the others.
''' </summary>
Public Class EtLogLine
    Private _LogTime As DateTime
    Private _Path As String
    Private _FirstRecordInSource As Integer
    Private _LastRecordInSource As Integer
    Private _LastRecordInDatabase As Integer
    Private _TransferStartRecord As Integer
    Private _RequestedRecords As Integer
    Private _TotalHistoricalRecords As Integer

    Public Property LogTime() As DateTime
        Get
            Return _LogTime
        End Get
        Set(ByVal value As DateTime)
            _LogTime = value
        End Set
    End Property
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property
    Public Property FirstRecordInSource() As Integer
        Get
            Return _FirstRecordInSource
        End Get
        Set(ByVal value As Integer)
            _FirstRecordInSource = value
        End Set
    End Property
    Public Property LastRecordInSource() As Integer
        Get
            Return _LastRecordInSource
        End Get
        Set(ByVal value As Integer)
            _LastRecordInSource = value
        End Set
    End Property
    Public Property LastRecordInDatabase() As Integer
        Get
            Return _LastRecordInDatabase
        End Get
        Set(ByVal value As Integer)
            _LastRecordInDatabase = value
        End Set
    End Property
    Public Property TransferStartRecord() As Integer
        Get
            Return _TransferStartRecord
        End Get
        Set(ByVal value As Integer)
            _TransferStartRecord = value
        End Set
    End Property
    ''' <summary>
    ''' Any Integer, zero or negative included, is accepted, and nothing here caps it against the
    ''' source range.
    ''' </summary>
    Public Property RequestedRecords() As Integer
        Get
            Return _RequestedRecords
        End Get
        Set(ByVal value As Integer)
            _RequestedRecords = value
        End Set
    End Property
    Public Property TotalHistoricalRecords() As Integer
        Get
            Return _TotalHistoricalRecords
        End Get
        Set(ByVal value As Integer)
            _TotalHistoricalRecords = value
        End Set
    End Property
End Class

''' <summary>
''' IsMeter is an Integer rather than a Boolean, so it can hold any value and defaults to 0. The
''' tests IsMeter = 1 and IsMeter &lt;&gt; 0 disagree for a value of 2. MaxRead is text, and no
''' number is parsed or limit applied here.
''' </summary>
Public Class EtLog
    Private _Path As String
    Private _Name As String
    Private _Description As String
    Private _GUID As String
    Private _ID As String
    Private _MaxRead As String
    Private _IsMeter As Integer


    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Public Property GUID() As String
        Get
            Return _GUID
        End Get
        Set(ByVal value As String)
            _GUID = value
        End Set
    End Property
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a String, so a numeric read limit must be parsed by the caller, and Nothing or
    ''' empty text throws when parsed with Integer.Parse.
    ''' </summary>
    Public Property MaxRead() As String
        Get
            Return _MaxRead
        End Get
        Set(ByVal value As String)
            _MaxRead = value
        End Set
    End Property
    Public Property IsMeter() As Integer
        Get
            Return _IsMeter
        End Get
        Set(ByVal value As Integer)
            _IsMeter = value
        End Set
    End Property
End Class

''' <summary>
''' Holds First, Previous and Last slots for LastRecordInDatabase and for RequestedRecords,
''' alongside LogTimeFirst, LogTimeLast, Reads, a Flag and a Comment. Nothing shifts values between
''' the slots. With Last at 500 and a new value of 650, the caller must first copy 500 into Previous
''' and only then assign 650 to Last, or the earlier value is lost.
''' </summary>
Public Class EtLogStat
    Private _LogTimeFirst As DateTime
    Private _LogTimeLast As DateTime
    Private _Path As String
    Private _Flag As Boolean
    Private _Comment As String
    Private _Reads As Integer
    Private _FirstRecordInSource As Integer
    Private _LastRecordInSource As Integer
    Private _LastRecordInDatabaseFirst As Integer
    Private _LastRecordInDatabasePrevious As Integer
    Private _LastRecordInDatabaseLast As Integer
    Private _RequestedRecordsFirst As Integer
    Private _RequestedRecordsPrevious As Integer
    Private _RequestedRecordsLast As Integer

    Public Property LogTimeFirst() As DateTime
        Get
            Return _LogTimeFirst
        End Get
        Set(ByVal value As DateTime)
            _LogTimeFirst = value
        End Set
    End Property
    Public Property LogTimeLast() As DateTime
        Get
            Return _LogTimeLast
        End Get
        Set(ByVal value As DateTime)
            _LogTimeLast = value
        End Set
    End Property
    Public Property Path() As String
        Get
            Return _Path
        End Get
        Set(ByVal value As String)
            _Path = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False, and it stays at whatever value was last assigned, because nothing here
    ''' sets or clears it from the other fields.
    ''' </summary>
    Public Property Flag() As Boolean
        Get
            Return _Flag
        End Get
        Set(ByVal value As Boolean)
            _Flag = value
        End Set
    End Property
    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property
    ''' <summary>
    ''' This counter starts at 0, and incrementing it is left to the caller. An increment past
    ''' 2,147,483,647 throws OverflowException.
    ''' </summary>
    Public Property Reads() As Integer
        Get
            Return _Reads
        End Get
        Set(ByVal value As Integer)
            _Reads = value
        End Set
    End Property
    Public Property FirstRecordInSource() As Integer
        Get
            Return _FirstRecordInSource
        End Get
        Set(ByVal value As Integer)
            _FirstRecordInSource = value
        End Set
    End Property
    Public Property LastRecordInSource() As Integer
        Get
            Return _LastRecordInSource
        End Get
        Set(ByVal value As Integer)
            _LastRecordInSource = value
        End Set
    End Property
    Public Property LastRecordInDatabaseFirst() As Integer
        Get
            Return _LastRecordInDatabaseFirst
        End Get
        Set(ByVal value As Integer)
            _LastRecordInDatabaseFirst = value
        End Set
    End Property
    ''' <summary>
    ''' Previous is never filled automatically from First or Last, so on a fresh instance it reads 0
    ''' until assigned.
    ''' </summary>
    Public Property LastRecordInDatabasePrevious() As Integer
        Get
            Return _LastRecordInDatabasePrevious
        End Get
        Set(ByVal value As Integer)
            _LastRecordInDatabasePrevious = value
        End Set
    End Property
    Public Property LastRecordInDatabaseLast() As Integer
        Get
            Return _LastRecordInDatabaseLast
        End Get
        Set(ByVal value As Integer)
            _LastRecordInDatabaseLast = value
        End Set
    End Property
    ''' <summary>
    ''' RequestedRecordsFirst is set independently of LastRecordInDatabaseFirst, so the two First
    ''' values can come from different reads if the caller assigns them at different times.
    ''' </summary>
    Public Property RequestedRecordsFirst() As Integer
        Get
            Return _RequestedRecordsFirst
        End Get
        Set(ByVal value As Integer)
            _RequestedRecordsFirst = value
        End Set
    End Property
    Public Property RequestedRecordsPrevious() As Integer
        Get
            Return _RequestedRecordsPrevious
        End Get
        Set(ByVal value As Integer)
            _RequestedRecordsPrevious = value
        End Set
    End Property
    Public Property RequestedRecordsLast() As Integer
        Get
            Return _RequestedRecordsLast
        End Get
        Set(ByVal value As Integer)
            _RequestedRecordsLast = value
        End Set
    End Property
End Class

''' <summary>
''' This has the same two members as ErrorLine but is a distinct type, so a WarnLine cannot be
''' passed where an ErrorLine is expected even though the data matches. LogTime reads as
''' DateTime.MinValue until set.
''' </summary>
Public Class WarnLine
    Private _LogTime As DateTime
    Private _Message As String
    Public Property LogTime() As DateTime
        Get
            Return _LogTime
        End Get
        Set(ByVal value As DateTime)
            _LogTime = value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property
End Class

''' <summary>
''' This mirrors WarnLine member for member and is kept separate by type only. Message may be
''' Nothing, because the setter stores any value unchanged.
''' </summary>
Public Class ErrorLine
    Private _LogTime As DateTime
    Private _Message As String
    Public Property LogTime() As DateTime
        Get
            Return _LogTime
        End Get
        Set(ByVal value As DateTime)
            _LogTime = value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property
End Class
