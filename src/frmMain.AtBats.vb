' Extracts a player's most recent plate appearances from a game feed JSON and stores up to four
' summarized results on the player object. ReadBatterAtBats selects every play whose batter id
' matches the player and walks them from last to first. It hands each play's JSON text to
' ReturnEventDetails, which fills one clsAtBatResult with the event description, a short symbol
' looked up in abbreviationsDictionary, and the inning. Only plays for which that function returns
' True are kept.
Imports Newtonsoft.Json.Linq
Imports System.Xml
Imports System.Drawing.Imaging


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables for Data Load"
#End Region


#Region "Game Event Subs"
    Private Sub ReadBatterAtBats(ByRef _JObject As JObject, sPlayerID As String, ByRef tP As clsPlayer)
        ' The id is inserted unquoted into the JSONPath filter, so only non-empty numeric ids are
        ' queried. With any other id the existing AtBatResults list is left as it is.
        If sPlayerID <> "" And IsNumeric(sPlayerID) Then
            ' LINQ DOESN'T HANDLE HYPHEN, ETC -- NEED TO USE SELECTTOKEN QUERY
            Dim hasError_LINQ As Boolean = False
            Dim query_LINQ As IEnumerable(Of JToken) = Nothing
            Try

                ' For id 123456 the path becomes $.liveData.plays.allPlays[?(@.matchup.batter.id
                ' == 123456)], a numeric comparison against each play's batter id.
                Dim path2 As String = ("$.liveData.plays.allPlays[?(@.matchup.batter.id == " & sPlayerID.Trim & ")]")

                query_LINQ = _JObject.SelectTokens(path2)


            Catch ex As Exception
                hasError_LINQ = True
            End Try

            ' Cleared before the result check, so a failed query leaves the player with no at-bats
            ' rather than stale ones from an earlier read.
            tP.AtBatResults.Clear()
            If Not hasError_LINQ And query_LINQ IsNot Nothing Then
                If query_LINQ.Count > 0 Then
                    Dim currentCount As Integer = 0
                    currentCount = query_LINQ.Count
                    ' Walking from the highest index down puts the latest plays first in the list.
                    Do While (currentCount >= 1)
                        ' The cap of four counts only plays that were accepted, so rejected plays
                        ' do not use up slots.
                        If tP.AtBatResults.Count >= 4 Then Exit Do

                        Dim abr As New clsAtBatResult
                        ' Each play is serialized to text here and parsed again inside
                        ' ReturnEventDetails.
                        If ReturnEventDetails(query_LINQ.ElementAtOrDefault(currentCount - 1).ToString, abr) Then
                            tP.AtBatResults.Add(abr)
                        End If

                        currentCount -= 1
                    Loop

                End If
            End If
        End If

    End Sub

    Private Function ReturnEventDetails(sEvent_JSON As String, ByRef _ABR As clsAtBatResult) As Boolean
        ' On empty input, or when the type is not atBat, control reaches End Function and the
        ' default False is returned.
        If sEvent_JSON.Trim <> "" Then

            Dim _BaseEventDetails_JSON As JObject = Nothing
            Dim hasError As Boolean = False
            Try
                _BaseEventDetails_JSON = JObject.Parse(sEvent_JSON)
            Catch ex As Exception
                hasError = True
            End Try

            If Not hasError Then
                Dim jToken As JToken = Nothing
                Try
                    jToken = _BaseEventDetails_JSON.SelectToken("$.result.type")
                Catch ex As Exception
                    hasError = True
                End Try

                If Not hasError And jToken IsNot Nothing Then
                    ' Return Event Details for ATBat - Hits, Outs, Errors
                    If jToken.ToString.Trim.ToUpper = "ATBAT" Then

                        ' DESC
                        Try
                            jToken = _BaseEventDetails_JSON.SelectToken("$.result.event")
                        Catch ex As Exception
                            hasError = True
                        End Try

                        If Not hasError And jToken IsNot Nothing Then
                            _ABR.ResultDesc = jToken.ToString
                        Else
                            Return False
                        End If

                        ' DETAILS
                        Try
                            jToken = _BaseEventDetails_JSON.SelectToken("$.result.eventType")
                        Catch ex As Exception
                            hasError = True
                        End Try

                        If Not hasError And jToken IsNot Nothing Then

                            Dim sEvent As String = ""
                            sEvent = jToken.ToString.Trim.ToLower

                            Dim _key As String = String.Empty
                            ' A field_out eventType is not specific enough, so the key comes from
                            ' the description instead. For example, "Pop Out" becomes "popout".
                            If sEvent = "field_out" Then
                                _key = _ABR.ResultDesc.Replace(" ", "").Trim.ToLower
                            Else
                                _key = sEvent.Replace(" ", "").Trim.ToLower
                            End If
                            ' Return object
                            Dim abv As eventAbbreviation = abbreviationsDictionary.Find(Function(t As eventAbbreviation) t.Value = _key)
                            If abv IsNot Nothing Then
                                _ABR.ResultSymbol = abv.ABV
                            Else
                                ' A dash stands in when no abbreviation entry matches the key.
                                _ABR.ResultSymbol = "-"
                            End If
                        Else
                            Return False
                        End If


                        ' INNING 
                        Try
                            jToken = _BaseEventDetails_JSON.SelectToken("$.about.inning")
                        Catch ex As Exception
                            hasError = True
                        End Try

                        If Not hasError And jToken IsNot Nothing Then
                            _ABR.Inning = jToken.ToString
                            ' True only after the description, symbol and inning are all set. On
                            ' an earlier False return the object may be partly filled, and the
                            ' caller discards it.
                            Return True
                        Else
                            Return False
                        End If

                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        End If
    End Function
#End Region

End Class
