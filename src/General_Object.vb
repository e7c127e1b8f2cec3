' Saves an object to an XML file and loads it back with XmlSerializer, so the type must be public
' with a parameterless constructor. A file written by SaveObject_ToXml reads back only when
' LoadObject_FromXml is given the same type.
Imports System.IO
Imports System.Xml.Serialization

Public Module General_Object
    ''' <summary>
    ''' Objectをxmlとして保存
    ''' </summary>
    ''' <param name="obj">オブジェクト</param>
    ''' <param name="filePath">ファイルパス（*.xml）</param>
    Public Sub SaveObject_ToXml(obj As Object, filePath As String)

        'XmlSerializerオブジェクトを作成
        Dim serializer As New XmlSerializer(obj.GetType())

        'ファイルに書き込むためのStreamWriterを開く
        Using fs As New StreamWriter(filePath)
            'シリアル化し、XMLファイルに保存する
            serializer.Serialize(fs, obj)
        End Using
    End Sub

    ''' <summary>
    ''' xmlファイルの読み込み
    ''' </summary>
    ''' <param name="objType">オブジェクトタイプ</param>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns>オブジェクト</returns>
    Public Function LoadObject_FromXml(objType As Type, filePath As String) As Object
        Dim obj As Object
        'XmlSerializerオブジェクトを作成
        Dim serializer As New XmlSerializer(objType)

        'ファイルを読み込むためのStreamReaderを開く
        Using fs As New StreamReader(filePath)
            'XMLファイルから逆シリアル化する
            obj = serializer.Deserialize(fs)
        End Using

        Return obj
    End Function

End Module
