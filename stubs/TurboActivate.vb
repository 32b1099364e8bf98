' Stand-in for the TurboActivate licence library (its wrapper and native DLL). It plays a licence
' server that always refuses: no copy is genuine or activated, a trial can be started but has no
' days left, activation and product keys are refused, and no feature has a value.
Namespace wyDay.TurboActivate

    Public Enum IsGenuineResult
        Genuine = 0
        GenuineFeaturesChanged = 1
        NotGenuine = 2
        NotGenuineInVM = 3
        InternetError = 4
    End Enum

    <Flags>
    Public Enum TA_Flags As UInteger
        TA_SYSTEM = 1
        TA_USER = 2
        TA_DISALLOW_VM = 4
        TA_UNVERIFIED_TRIAL = 16
        TA_VERIFIED_TRIAL = 32
    End Enum

    Public Enum TA_DateCheckFlags As UInteger
        TA_HAS_NOT_EXPIRED = 1
    End Enum

    Public Class TurboActivateException
        Inherits Exception

        Public Sub New()
            MyBase.New("TurboActivate error.")
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class TurboActivate
        Public ReadOnly VersionGUID As String

        Public Sub New(guid As String, Optional pdetsFilename As String = Nothing)
            VersionGUID = guid
        End Sub

        Public Function IsGenuine() As IsGenuineResult
            Return IsGenuineResult.NotGenuine
        End Function

        Public Function IsGenuine(daysBetweenChecks As UInteger, graceDaysOnInetErr As UInteger, skipOffline As Boolean, offlineShowInetErr As Boolean) As IsGenuineResult
            Return IsGenuineResult.NotGenuine
        End Function

        Public Function IsActivated() As Boolean
            Return False
        End Function

        Public Sub Activate(extraData As String)
            Throw New PkeyRevokedException()
        End Sub

        Public Sub Deactivate(eraseKey As Boolean)
            Throw New NotActivatedException()
        End Sub

        Public Function GetFeatureValue(featureName As String) As String
            Throw New TurboActivateException("Failed to get feature value. The feature doesn't exist.")
        End Function

        Public Function GetPKey() As String
            Throw New NotActivatedException()
        End Function

        Public Function IsDateValid(dateTime As String, flags As TA_DateCheckFlags) As Boolean
            Return False
        End Function

        Public Sub UseTrial(flags As TA_Flags, extraData As String)
        End Sub

        Public Function TrialDaysRemaining(flags As TA_Flags) As UInteger
            Return 0
        End Function
    End Class
End Namespace
