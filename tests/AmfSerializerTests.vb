Option Strict Off

Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports Captvty
Imports Captvty.FluorineFx
Imports Xunit

Public Class AmfSerializerTests

    <Fact>
    Public Sub Amf3MessageOfTheBrightcoveShapeReadsBack()
        Dim item As New ASObject("test.Item")
        item.Add("key", "value")
        Dim request As New ASObject("test.Request")
        request.Add("page", "page.html")
        request.Add("id", 1234567890123L)
        request.Add("kind", 2)
        request.Add("items", New ArrayList(New ASObject() {item}))
        Dim message As New AmfMessage(CType(3, UInt16))
        message.AddBody(New AmfBody("service.call", String.Empty, New ArrayList(New ASObject() {Nothing, request})))

        Dim data As Byte()
        Using stream As New MemoryStream()
            Using writer As New AmfWriter(stream)
                writer.WriteMessage(message)
            End Using
            data = stream.ToArray()
        End Using
        Dim content As Object
        Using reader As New AmfReader(New MemoryStream(data))
            content = reader.ReadMessage().GetBody(0).GetContent()
        End Using

        Dim values = DirectCast(content, Object())
        Assert.Equal(2, values.Length)
        Assert.Null(values(0))
        Dim read = DirectCast(values(1), ASObject)
        Assert.Equal("test.Request", read.TypeName)
        Assert.Equal(New String() {"page", "id", "kind", "items"}, read.Keys)
        Assert.Equal("page.html", read("page"))
        Assert.Equal(1234567890123L, CLng(read("id")))
        Assert.Equal(CObj(2), read("kind"))
        Dim items = DirectCast(read("items"), Object())
        Assert.Equal("test.Item", DirectCast(items(0), ASObject).TypeName)
        ' Walked late-bound, as the provider walks its reply.
        Assert.Equal("value", CStr(content(1)("items")(0)("key")))
    End Sub

    <Fact>
    Public Sub Amf0MessageReadsBack()
        Dim map As New Dictionary(Of String, Object) From {{"name", "text"}, {"size", 3.5}}
        Dim message As New AmfMessage(0)
        message.AddBody(New AmfBody("service.call", "/1", New ArrayList From {"word", 42.0, Nothing, New Double() {1, 2}, map}))

        Dim data As Byte()
        Using stream As New MemoryStream()
            Using writer As New AmfWriter(stream)
                writer.WriteMessage(message)
            End Using
            data = stream.ToArray()
        End Using
        Dim body As AmfBody
        Using reader As New AmfReader(New MemoryStream(data))
            body = reader.ReadMessage().GetBody(0)
        End Using

        Assert.Equal("service.call", body.Target)
        Assert.Equal("/1", body.Response)
        Dim values = DirectCast(body.GetContent(), Object())
        Assert.Equal("word", values(0))
        Assert.Equal(CObj(42.0), values(1))
        Assert.Null(values(2))
        Assert.Equal(New Object() {1.0, 2.0}, DirectCast(values(3), Object()))
        Dim read = DirectCast(values(4), ASObject)
        Assert.Equal("text", read("name"))
        Assert.Equal(CObj(3.5), read("size"))
    End Sub
End Class
