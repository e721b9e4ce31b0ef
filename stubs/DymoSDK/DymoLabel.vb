' Stand-in for the DYMO SDK and its printers: a label template is an XML file in which every
' element with a child <Name> is a label object of that name, and its child <Text> holds the
' object's value.
Imports System.IO
Imports DymoSDK.Interfaces

Namespace Implementations
    Public Class DymoLabel
        Implements IDymoLabel

        Public Shared ReadOnly Property Instance As IDymoLabel = New DymoLabel()
        ' The template loaded last, with the values set since.
        Friend Document As XDocument

        ''' <summary>
        ''' Replaces the label loaded before. A missing file throws.
        ''' </summary>
        Public Sub LoadLabelFromFilePath(path As String) Implements IDymoLabel.LoadLabelFromFilePath
            Using stream As FileStream = File.OpenRead(path)
                Document = XDocument.Load(stream)
            End Using
        End Sub

        ''' <summary>
        ''' A name that the template lacks throws, so the caller skips the print.
        ''' </summary>
        Public Function GetLabelObject(name As String) As ILabelObject Implements IDymoLabel.GetLabelObject
            Dim element As XElement = Document.Descendants().FirstOrDefault(Function(e) e.Element("Name")?.Value = name)
            If element Is Nothing Then Throw New ArgumentException("The label has no object named " + name)
            Return New LabelObject With {.Element = element}
        End Function

        Public Sub UpdateLabelObject(labelObject As ILabelObject, value As String) Implements IDymoLabel.UpdateLabelObject
            DirectCast(labelObject, LabelObject).Element.SetElementValue("Text", value)
        End Sub

        Private Class LabelObject
            Implements ILabelObject
            Public Element As XElement
        End Class
    End Class
End Namespace
