' Turns objects of any type into XML text and back with XmlSerializer; Serialize writes UTF-8 into
' memory without namespace declarations, then reads that text back and relabels its declared
' encoding.
Imports System.IO

Public Class COMDataSerializer
    Public Function Deserialize(Of T)(input As String) As T
        Dim ser As New XmlSerializer(GetType(T))
        Using sr As New StringReader(input)

            Return DirectCast(ser.Deserialize(sr), T)
        End Using
    End Function

    Public Function Serialize(Of T)(input As T) As String
        Dim ser As New XmlSerializer(GetType(T), "")
        Using ms As New MemoryStream()
            Using sw As New StreamWriter(ms, System.Text.Encoding.GetEncoding("UTF-8"))
                Dim ns As New XmlSerializerNamespaces()
                ns.Add("", "") 'Disable the xmlns so we just get the XML that we want.
                ser.Serialize(sw, input, ns)
                sw.Flush()

                ' Writing left the stream at its end, so it is rewound before reading it back.
                ms.Position = 0
                Using sr As New StreamReader(ms)

                    ' Only the declaration's label changes; the characters stay as decoded.
                    Return sr.ReadToEnd().Replace("encoding=""utf-8""", "encoding=""ISO-8859-1""")
                End Using
            End Using
        End Using
    End Function
End Class
