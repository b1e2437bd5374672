' Converts one source record's marriage parties by handing the same reader, destination
' connection, document ID and log settings to three handlers in turn: bride, then groom, then
' witnesses.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain

Partial Module modMain

    ''' <summary>
    ''' All three handlers share logsList, so any log entries they add accumulate in the caller's
    ''' list.
    ''' </summary>
    Public Sub ProcessMarriagePartiesFromMainData(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, _
                                                  ByVal iDocID As Integer, ByVal docNumToLog As String, ByVal logTemplate As ConversionLog, _
                                                  ByVal logsList As List(Of ConversionLog), ByVal licenseId As Integer?, ByVal dataMode As String)

        processBridePartyOneData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode) 'Party One = Bride
        processGroomPartyTwoData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode) 'Party Two = Groom
        ' Witnesses are processed last, after both parties.
        processWitnessData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)

    End Sub    'ProcessMarriagePartiesFromMainData

End Module    'modMain
