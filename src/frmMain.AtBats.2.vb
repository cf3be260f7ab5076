' Reads one play-by-play event given as JSON text and copies its at-bat outcome into a
' caller-supplied clsAtBatResult. The function works through the JSON in a fixed order: the result
' type, the event text, the event type, and then the inning. Any missing value along that path
' stops it with a False result.
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Class Methods "
    ''' <summary>
    ''' Returns True only after the inning is stored. Empty text, unparsable JSON, or a result type
    ''' other than ATBAT all return False, because a VB function that ends without a Return yields
    ''' the default Boolean. _ABR may be partly filled even when the result is False.
    ''' </summary>
    Private Function ReturnEventDetails(ByVal sEvent_JSON As String, ByRef _ABR As clsAtBatResult) As Boolean
        If sEvent_JSON.Trim <> "" Then

            Dim jObject As JObject = Nothing
            Dim hadParseError As Boolean = False
            Try
                jObject = JObject.Parse(sEvent_JSON)
            Catch ex As Exception
                hadParseError = True
            End Try
            ' The flag never resets, so any failed parse or lookup makes every later check fail.
            If hadParseError = False Then

                ' EVENT TYPE
                Dim jToken As JToken = Nothing
                Try
                    jToken = jObject.SelectToken("$.result.type")
                Catch ex As Exception
                    hadParseError = True
                End Try
                If hadParseError = False And jToken IsNot Nothing Then
                    ' The match ignores case and surrounding spaces, so " AtBat " counts as an
                    ' at-bat.
                    If jToken.ToString.Trim.ToUpper = "ATBAT" Then

                        Try
                            jToken = jObject.SelectToken("$.result.event")
                        Catch ex As Exception
                            hadParseError = True
                        End Try
                        If hadParseError = False And jToken IsNot Nothing Then
                            ' The event text is stored as-is, with no trimming.
                            _ABR.ResultDesc = jToken.ToString
                        Else
                            Return False
                        End If

                        Try
                            jToken = jObject.SelectToken("$.result.eventType")
                        Catch ex As Exception
                            hadParseError = True
                        End Try
                        If hadParseError = False And jToken IsNot Nothing Then
                            ' For example, "Hit_By_Pitch " becomes "hit_by_pitch" here and maps to
                            ' "HBP".
                            Dim sType As String = ""
                            sType = jToken.ToString.Trim.ToLower
                            If sType = "field_out" Then
                                _ABR.ResultSymbol = "FO"
                            ElseIf sType = "force_out" Then
                                _ABR.ResultSymbol = "FO"
                            ElseIf sType = "strikeout" Then
                                _ABR.ResultSymbol = "K"
                            ElseIf sType = "single" Then
                                _ABR.ResultSymbol = "1B"
                                ' Base is set only for singles, doubles and triples, and holds the
                                ' base reached. For every other outcome, including home runs, Base
                                ' keeps whatever value the caller gave it.
                                _ABR.Base = "1"

                            ElseIf sType = "double" Then
                                _ABR.ResultSymbol = "2B"
                                _ABR.Base = "2"
                            ElseIf sType = "triple" Then
                                _ABR.ResultSymbol = "3B"
                                _ABR.Base = "3"

                            ElseIf sType = "home_run" Then
                                _ABR.ResultSymbol = "HR"
                            ElseIf sType = "walk" Then
                                _ABR.ResultSymbol = "W"
                            ElseIf sType = "intent_walk" Then
                                _ABR.ResultSymbol = "IW"
                            ElseIf sType = "hit_by_pitch" Then
                                _ABR.ResultSymbol = "HBP"
                            ElseIf sType = "hit_by_ball" Then
                                _ABR.ResultSymbol = "HBB"
                            ElseIf sType = "left_on_base" Then
                                _ABR.ResultSymbol = "LOB"

                            ElseIf sType.EndsWith("_ball") Or sType = "ball" Then
                                _ABR.ResultSymbol = "Ball"

                            ElseIf sType.Contains("error") Then
                                _ABR.ResultSymbol = "E"
                            ElseIf sType.Contains("double_play") Then
                                _ABR.ResultSymbol = "DP"
                            End If

                        Else
                            Return False
                        End If

                        ' INNING
                        Try
                            jToken = jObject.SelectToken("$.about.inning")
                        Catch ex As Exception
                            hadParseError = True

                        End Try
                        If hadParseError = False And jToken IsNot Nothing Then
                            ' The token's text is stored, so an inning of 7 becomes "7".
                            _ABR.Inning = jToken.ToString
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
