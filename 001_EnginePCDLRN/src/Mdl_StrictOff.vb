' Tests whether a string converts to Boolean. The words True and False, and any nonzero number,
' return True; "0" and other text return False.
Option Strict Off
Option Explicit On

Module Mdl_StrictOff  '>>> function IsBoolean(value as string) as Boolean

    '>>> IsBoolean()
    Public Function IsBoolean(ByVal value As String) As Boolean

        Try

            Select Case IsNumeric(value)

                Case False
                    ' Text that CBool cannot convert throws into the empty Catch, which leads to
                    ' the final False.
                    Dim dummyBool As Boolean = CBool(value)
                    Return True

                Case True

                    Dim numberValue As String = value

                    Select Case numberValue

                        ' With Option Strict Off the string is compared numerically, so "0" and
                        ' "0.0" both match here.
                        Case 0
                            Return False
                        Case Else

                            Select Case True

                                Case CBool(value), Not CBool(value)
                                    Return True
                                Case Else
                                    Return False
                            End Select

                    End Select

            End Select

        Catch ex As Exception
        End Try

        Return False
    End Function '<<< IsBoolean

End Module '<<< function IsBoolean(value as string) as Boolean
