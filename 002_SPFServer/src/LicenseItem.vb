Imports SPF.Server.Utilities
Imports SPF.Server.Schema.Collections
Imports SPF.Common.Constants
Imports SPF.Diagnostics


''' <summary>
''' Represents lic info.
''' </summary>
''' <remarks></remarks>

Public Class LicenseItem

    ''' <summary>
    ''' Pairs a license type, fixed at construction, with a checked-out flag that starts False.
    ''' </summary>
    Private meLicenseType As MMSLicenseTypes = MMSLicenseTypes.NONE
    Private mbLicenseCheckedOut As Boolean = False

    Public Sub New(peLicenseType As MMSLicenseTypes)
        meLicenseType = peLicenseType
    End Sub

    '/// <summary>
    '/// Returns the type of license.
    '/// </summary>

    Public ReadOnly Property LicenseType() As MMSLicenseTypes
        Get
            Return meLicenseType
        End Get
    End Property

    '/// <summary>
    '/// Gets or sets the license check out flag.
    '/// </summary>

    Public Property LicenseCheckedOut() As Boolean
        Get
            Return mbLicenseCheckedOut
        End Get
        Set(Value As Boolean)
            mbLicenseCheckedOut = Value
        End Set
    End Property

End Class
