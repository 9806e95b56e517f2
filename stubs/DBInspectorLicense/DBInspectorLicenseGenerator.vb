' Stand-in for the licence library (not part of this program): DBInspectorLicense.DBInspectorLicenseGenerator. It accepts no key.
Namespace DBInspectorLicense

    ''' <summary>
    ''' The licence check. This stand-in refuses every key: IsValid is always False and Version is
    ''' always the free, unregistered edition.
    ''' </summary>
    Public Class DBInspectorLicenseGenerator

        ''' <summary>Editions. Free, SimpleEdition and VeryDBInspector are the same unregistered edition.</summary>
        Public Enum DBInspectorVersion
            Free = 0
            SimpleEdition = 0
            VeryDBInspector = 0
            VeryDBInspectorPlus = 1
            SydaRaDBInspector = 2
            Professional = 3
        End Enum

        Public ExpectedLicensedTo As String = ""

        Public ReadOnly Property Version() As DBInspectorVersion
            Get
                Return DBInspectorVersion.Free
            End Get
        End Property

        Public ReadOnly Property IsValid() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>The registry value name the key is stored under.</summary>
        Public ReadOnly Property RegistryKey() As String
            Get
                Return "LicenseKey"
            End Get
        End Property

        ''' <summary>Accepts no key; throws when no key is given at all.</summary>
        Public Sub Validate(ByVal Key As String, ByVal N As Integer)
            If String.IsNullOrEmpty(Key) Then Throw New ArgumentException("No registration key was given.", "Key")
        End Sub
    End Class

End Namespace
