Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Module modMain

#Region "Declarations"

#End Region

#Region "Marriage Parties procedures From Main Data"

    ''' <summary>
    ''' Hands one record's parties to the bride, groom and witness steps, in that order, passing
    ''' each the same reader, connection, log template and log list. No exception is caught here, so
    ''' a failing step skips the later ones.
    ''' </summary>
    Public Sub ProcessMarriagePartiesFromMainData(ByVal dataReader As Object,
                                                  ByVal sqlDestConnection As SqlConnection,
                                                  ByVal iDocID As Integer,
                                                  ByVal docNumToLog As String,
                                                  ByVal logTemplate As ConversionLog,
                                                  ByVal logsList As List(Of ConversionLog),
                                                  ByVal licenseId As Integer?,
                                                  ByVal dataMode As String)

        ProcessBridePartyOneData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)
        ProcessGroomPartyTwoData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)
        ProcessWitnessData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)

    End Sub

#End Region

End Module
