' Reasons a load can fail; UnknownError is 0 and thus the default.
Namespace App.Core.DataModel
  Public Enum LoadExceptionReason
    UnknownError
    InvalidFileFormat
    InvalidData
    UnauthorizedAccess
    IOError
    FileNotFound
    InvalidPath
    IncompatibleProgramVersion

    MissingLicenseFeature
  End Enum
End Namespace
