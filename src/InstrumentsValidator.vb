' Builds a ConversionStorage.Domain.Instrument from an instrument name and code, cutting each to a
' maximum length. When a value is cut, a Truncation ConversionLog is added to the caller's list.
' Callers set the name and code through the two setters and then call Validate. Validate copies
' only those two values into a new Instrument.
Option Explicit On
Option Strict On

Public Class InstrumentsValidator

    Private iBookTypeID As Integer = 0
    Private iFeeStructureID As Integer = 0
    Private sName As String = String.Empty
    Private sCode As String = String.Empty
    Private bIsDocumentType As Boolean = True
    Private sParty1 As String = String.Empty
    Private sParty2 As String = String.Empty
    Private bActive As Boolean = True
    Private bCanRelease As Boolean = False
    Private bRestricted As Boolean = False
    Private iFieldGroupID As Integer = 0
    Private bShowMainTab As Boolean = True
    Private bShowFeeTab As Boolean = True
    Private bShowRelatingTab As Boolean = True
    Private bShowLegalsTab As Boolean = True
    Private bShowExtendedTab As Boolean = True
    Private bShowAssessorTab As Boolean = True
    Private bShowCollateralTab As Boolean = True
    Private sDocLabel As String = String.Empty
    Private bLienSearch As Boolean = False
    Private iWorkflowSchemaID As Integer = 0
    Private sDocLabel2 As String = String.Empty
    Private bSalesReport As Boolean = False
    Private beRecord As Boolean = False
    Private bMortgageRegistration As Boolean = False
    Private bPT55 As Boolean = False
    Private iFileNumberGroupID As Integer = 0
    Private bHasLabelsDefined As Boolean = False
    Private ieRecordingSchemaID As Integer = 0
    Private bExportToiDoc As Boolean = False

    ''' <summary>
    ''' Names over 50 characters keep their first 50 and add one log holding both the original and
    ''' the cut value. A name of 50 or fewer is stored unchanged with no log. A null Name throws on
    ''' .Length.
    ''' </summary>
    Public Sub setInstrumentName(Name As String, logs As List(Of ConversionStorage.Domain.ConversionLog))
        If (Name.Length > 50) Then
            sName = Name.Substring(0, 50)
            Dim log As New ConversionStorage.Domain.ConversionLog
            ' The log is not tied to any document, so DocNumber is empty and DocID is zero; only
            ' the values, comment, section and type identify it.
            log.DocNumber = ""
            log.DocID = 0
            log.OriginalValue = Name
            log.NewValue = sName
            log.Exception = ""
            log.InnerException = ""
            log.Comment = "Truncating instrument name"
            log.ConversionSection = GlobalMethods.ConversionSections.Instruments.ToString
            log.Type = GlobalMethods.EventType.Truncation.ToString
            logs.Add(log)

        Else
            sName = Name
        End If
    End Sub

    ''' <summary>
    ''' Codes over 15 characters keep their first 15, so a 20-character code loses its last 5. instrumentName
    ''' only labels the log comment so the change can be traced to its instrument.
    ''' </summary>
    Public Sub setCode(Code As String, instrumentName As String, logs As List(Of ConversionStorage.Domain.ConversionLog))
        ' A code of exactly 15 characters is kept whole and adds no log; like the name, a null
        ' Code throws here.
        If (Code.Length > 15) Then
            sCode = Code.Substring(0, 15)
            Dim log As New ConversionStorage.Domain.ConversionLog
            log.DocNumber = ""
            log.DocID = 0
            log.OriginalValue = Code
            log.NewValue = sCode
            log.Exception = ""
            log.InnerException = ""
            log.Comment = "Truncating instrument code for " + instrumentName
            log.ConversionSection = GlobalMethods.ConversionSections.Instruments.ToString
            log.Type = GlobalMethods.EventType.Truncation.ToString
            logs.Add(log)
        Else
            sCode = Code
        End If
    End Sub

    ''' <summary>
    ''' Makes no checks of its own and never touches the logs. If a setter was never called, that
    ''' field is returned as an empty string.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.Instrument
        Dim i As New ConversionStorage.Domain.Instrument()
        With i
            .Name = sName
            .Code = sCode
        End With
        Return i
    End Function

End Class
