' Wraps one XML settings file: the constructor writes a default SystemRS template when the file is
' missing, then loads it into one in-memory XmlDocument that both accessors share. GetElement and
' SaveElement find a parent element anywhere by name, then a child under it. Reads come from
' memory, and each successful write saves the whole document back to XmlFile.
Imports System.IO
Imports System.Xml
Public Class CSysXML

    Dim mXmlDoc As New XmlDocument
    Public XmlFile As String
    Public Sub New(cFile As String)
        ' Errors here are skipped, so a failed write or Load leaves an empty document and later
        ' lookups return their error values.
        On Error Resume Next
        '文件不存在时替换模板文件
        If Not FileIO.FileSystem.FileExists(cFile) Then
            Dim wr = New System.IO.StreamWriter(cFile, False, System.Text.Encoding.UTF8)
            Call wr.WriteLine("<?xml version=""1.0"" encoding=""gb2312""?>")
            Call wr.WriteLine("<SystemRS>")
            Call wr.WriteLine("  <IS>")
            Call wr.WriteLine("    <num>192.168.1.101</num>")
            Call wr.WriteLine("  </IS>")
            Call wr.WriteLine("  <Reg>")
            Call wr.WriteLine("    <xpath></xpath>")
            Call wr.WriteLine("  </Reg>")
            Call wr.WriteLine("  <RunVS>")
            Call wr.WriteLine("    <xhide>True</xhide>")
            Call wr.WriteLine("  </RunVS>")
            Call wr.WriteLine("</SystemRS>")
            Call wr.Close()
        End If
        XmlFile = cFile
        Call mXmlDoc.Load(XmlFile)
    End Sub
    '获取节点属性
    Public Function GetElement(node As String, element As String) As String
        On Error GoTo L0
        ' For example, GetElement("RunVS", "xhide") on the template finds the first RunVS at any
        ' depth and returns "True". A missing parent or child gives Nothing, and using it jumps to
        ' L0.
        Dim xn As XmlNode = mXmlDoc.SelectSingleNode("//" & node)
        Dim xn2 As XmlNode = xn.SelectSingleNode(element)
        Return xn2.InnerText
L0:
        Return "Get Xml Error."
    End Function
    '设置节点属性
    Public Function SaveElement(node As String, element As String, val As String) As Boolean
        On Error GoTo L0
        Dim xn As XmlNode = mXmlDoc.SelectSingleNode("//" & node)
        Dim xn2 As XmlNode = xn.SelectSingleNode(element)
        xn2.InnerText = val      '向节点内添加
        ' The file is rewritten only after the change succeeds in memory; a failed save returns
        ' False even though the in-memory value has already changed.
        Call mXmlDoc.Save(XmlFile)
        Return True
L0:
        Return False
    End Function
 
End Class
