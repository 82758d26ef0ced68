' Holds application-wide state shared through Module1: the application object, the main form and a
' shared assistant client, along with unit conversion factors. ConvertUnit multiplies by the
' field-to-metric factors and divides by them when converting metric to field. The date helpers
' format with patterns held by FutureApp, so FutureApp must be set before they are called.
Imports OpenAI.Assistants
Imports OpenAI

Partial Friend Module Module1

    Public FutureApp As FUTUREApplication
    Public fMainForm As frmMainV2
    ''' <summary>
    ''' Starts as Nothing; nothing here creates it.
    ''' </summary>
    Friend m_sharedOpenAIClient As AssistantClient = Nothing

#Region " Constants"
    Public Const DefaultWellMaxLiftGas As Double = 5000
    Public Const ftM3toSTB As Double = 6.2898224
    Public Const ftSTBtoM3 As Double = 0.158987
    Public Const ftM3toKSCF As Double = 0.035315
    Public Const ftKM3toKSCF As Double = 35.315
    Public Const ftKSCFtoM3 As Double = 28.31657936
    Public Const ftKSCFtoKM3 As Double = 0.02831657936
    Public Const ftBARtoPSI As Double = 14.503774
    Public Const ftPSItoBAR As Double = 0.06894757
    Public Const ftKSCFperSTBtoM3perM3 As Double = 178.1062562
    Public Const ftKSCFperSTBtoKM3perM3 As Double = 0.1781062562
    Public Const ftM3perM3toKSCFperSTB As Double = 0.0056146259
    Public Const ftM3perKM3toSTBperKSCF As Double = 0.1781062562
    Public Const ftSTBperKSCFtoM3perKM3 As Double = 5.6146259
#End Region 'Constants

    <System.Runtime.CompilerServices.Extension>
    Public Function ToFUTUREStoredDateFormat(myDate As Date) As String
        Return myDate.ToString(FutureApp.StoredDateFormat)
    End Function
    Public Function ToFUTUREStoredDateAndTimeFormat(myDate As Date) As String
        Return myDate.ToString(FutureApp.StoredDateAndTimeFormat)
    End Function

End Module
