''' <summary>
''' Enumeration of device registration error codes with explicit numeric values; the first member,
''' Unknown, defaults to zero.
''' </summary>
Public Enum DeviceRegistrationErrorCode
    [Unknown]
    InterfaceDisabled = 1
    InvalidRequestFormat = 3
    UnknownClientVersion = 4
    BlankPassword = 6
    MissingDeviceUserNameOrPassword = 7
    InvalidParameterSyntax = 8
    InvalidCharactersInCredentials = 9
    InternalError = 11
    DeviceAlreadyExists = 13
End Enum
