''' <summary>
''' Lists three license kinds: Trial, Registered and Unlimited.
''' </summary>
Public Enum LicenseTypes
    Trial
    Registered
    Unlimited
End Enum
