''' <summary>
''' Converts text to a string of three-digit character codes and back. getFromText pads each Asc
''' value to three digits, e.g. "A" (65) becomes "065". setToText then reads fixed three-character
''' groups and turns each back with Chr.
''' </summary>
Module asciiCode

     Public Function getFromText(ByVal inTxt As String) As String
          LogMod.Log("getFromText()")
          'A függvény a karaktereket Ascii konvertálja át '000'-s formátumra
          Dim ascS As Integer
          Dim i As Integer

          getFromText = ""
          ascS = 0

          ' Starts at 1 because Mid$ positions are one-based.
          For i = 1 To inTxt.Length
               ascS = Asc(Mid$(inTxt, i, 1))
               If ascS = 0 Then
                    getFromText = getFromText & "000"
               ElseIf ascS < 10 Then
                    getFromText = getFromText & "00" & ascS.ToString
               ElseIf ascS > 9 And ascS < 100 Then
                    getFromText = getFromText & "0" & ascS.ToString
               Else
                    getFromText = getFromText & ascS.ToString
               End If
          Next
     End Function

     Public Function setToText(ByVal intTxt As String) As String
          LogMod.Log("setToText()")
          Dim i As Integer

          setToText = ""

          ' A shorter trailing group, e.g. "65", is still read as a number.
          For i = 1 To intTxt.Length Step 3
               setToText = setToText & Chr(Int(Mid$(intTxt, i, 3)))
          Next
     End Function

End Module
