''' <summary>
''' Result codes carried by every CoreMessage. WCF writes enum members by name.
''' </summary>
''' <remarks>
''' The numbers matter: LogObservation reads ErrCode = 5 as "asset not found", and
''' CoreMessage.IsTxError counts 13 and up as transport failures set by the client itself.
''' Names that the service and its clients use for the same condition share one value.
''' </remarks>
Public Enum ErrorCode As Integer
    Success = 0
    Unknown = 1
    UnknownError = 1
    UnknownFailure = 1
    NullError = 2
    GeneralError = 3
    ''' <summary>
    ''' The station has no licence; clients sign in again on this code.
    ''' </summary>
    NotAuthorized = 4
    StnNotLicensed = 4
    LicenseNotFound = 4
    NotFound = 5
    InvalidActivationKey = 6
    ActivationKeyInvalid = 6
    InvalidLicenseKeyLength = 6
    DatabaseError = 7
    UnableToSql = 7
    SqlException = 7
    SqlError = 7
    ''' <summary>
    ''' No StationMaster row for the key or token given.
    ''' </summary>
    StationDoesNotExist = 8
    StnNotConfigured = 8
    NoRecords = 8
    AuthenticationFaliure = 9
    StationMasterError = 10
    InvalidStationNumber = 11
    UnknownCoreWebMethodException = 12
    ''' <summary>
    ''' No answer from the server (set by the client).
    ''' </summary>
    ServerFault = 13
    NoResponse = 14
End Enum
