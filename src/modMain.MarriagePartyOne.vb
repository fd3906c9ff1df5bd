' Moves one marriage record's parties from the source reader into the destination database. The
' dispatcher runs the groom, bride and witness steps one after another with the same reader,
' connection and log list. The groom step validates and writes the party first, then gets that
' party's row ID. It then validates and writes the father and mother against that ID, so the party
' write has to finish before the parents. Errors in the groom step become ConversionLog entries
' instead of exceptions.
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Module modMain

#Region "Declarations"

#End Region

#Region "Marriage Parties procedures From Main Data"

    ''' <summary>
    ''' Hands one record's parties to the groom, bride and witness steps, in that order, passing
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

        ProcessGroomPartyOneData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)
        ProcessBridePartyTwoData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)
        ProcessWitnessData(dataReader, sqlDestConnection, iDocID, docNumToLog, logTemplate, logsList, licenseId, dataMode)

    End Sub

    ''' <summary>
    ''' The party-one twin of ProcessBridePartyTwoData: reads the first party (groom type) and that
    ''' party's father and mother through the marriageParty… fields, then inserts or, with dataMode
    ''' "Update Records", updates them. Errors are added to logsList and are never rethrown.
    ''' </summary>
    Public Sub ProcessGroomPartyOneData(ByVal dataReader As Object,
                                        ByVal sqlDestConnection As SqlConnection,
                                        ByVal iDocID As Integer,
                                        ByVal docNumToLog As String,
                                        ByVal logTemplate As ConversionLog,
                                        ByVal logsList As List(Of ConversionLog),
                                        ByVal licenseId As Integer?,
                                        ByVal dataMode As String)
        Try
            ' The validated party feeds both branches below. In update mode, its Type together
            ' with licenseId picks the existing row to change.
            Dim marriagePartyData As MarriageParty = ValidateMarriagePartyOne(dataReader, sqlDestConnection, licenseId, MarriagePartiesValidator.Type.Groom, logsList, logTemplate)
            ' Both branches assign this before the parents use it. An exception earlier jumps to
            ' Catch, so parents are never written with 0.
            Dim iNewGroomPartyID As Integer = 0

            ' Any other dataMode value, including Nothing, takes the insert path.
            If dataMode = "Update Records" Then
                Dim marriagePartyRec = DataController.MarriageParty.GetMarriageParty(licenseId, marriagePartyData.Type)
                marriagePartyRec = UpdateExistingMarriagePartyFields(marriagePartyRec, marriagePartyData)
                DataController.MarriageParty.UpdateMarriageParty(marriagePartyRec)
                iNewGroomPartyID = marriagePartyRec.ID
            Else
                DataController.MarriageParty.StoreMarriageParty(marriagePartyData)
                ' The parents below are keyed to this ID, so it must be read after the store and
                ' before they are validated.
                iNewGroomPartyID = GetNewRecordID(sqlDestConnection, "MarriageParties")
            End If

            ' Father first, then mother, as in the twin.
            Dim marriageParentsList As New List(Of MarriagePartyParent) From {
                ValidateMarriagePartyOneParent(dataReader, sqlDestConnection, iNewGroomPartyID, MarriagePartyParentsValidator.Type.Father, logsList, logTemplate),
                ValidateMarriagePartyOneParent(dataReader, sqlDestConnection, iNewGroomPartyID, MarriagePartyParentsValidator.Type.Mother, logsList, logTemplate)}

            ' Each parent row is found by the party ID plus its parent Type, matching how the
            ' party itself was found by license and Type.
            If dataMode = "Update Records" Then
                For Each marriagePartyParentData As MarriagePartyParent In marriageParentsList
                    Dim marriagePartyParentRec = DataController.MarriagePartyParent.GetMarriagePartyParent(iNewGroomPartyID, marriagePartyParentData.Type)
                    marriagePartyParentRec = UpdateExistingMarriagePartyParentFields(marriagePartyParentRec, marriagePartyParentData)
                    DataController.MarriagePartyParent.UpdateMarriagePartyParent(marriagePartyParentRec)
                Next
            Else
                ' Both parents are inserted through one call.
                DataController.MarriagePartyParent.StoreMarriagePartyParents(marriageParentsList)
            End If
        Catch ex As Exception
            ' Only the exception message is kept, and the original and new values are left empty.
            ' Because the exception is swallowed, the dispatcher still goes on to the bride and
            ' witness steps.
            logsList.Add(New ConversionLog() With {.DocID = iDocID, .DocNumber = docNumToLog, .OriginalValue = String.Empty, .NewValue = String.Empty, .Exception = ex.Message, .InnerException = String.Empty,
                         .Comment = "Exception occurred writing marriage bride/party one record", .ConversionSection = ConversionSections.Parties.ToString, .Type = EventType.Exception.ToString})
        End Try
    End Sub

#End Region

End Module
