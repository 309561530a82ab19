' Stand-in for the host program's XML services (namespace com.sap.bi.et.common.BExXMLServices):
' an XmlDocument with the host's text, file and stylesheet helpers, on System.Xml and
' XslCompiledTransform. The named stylesheets ("rules") are files beside this assembly.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace com.sap.bi.et.common.BExXMLServices

    Public Class BExXMLServiceException
        Inherits System.Exception

        Public Sub New(ByVal iMessage As String, ByVal iInner As System.Exception)
            MyBase.New(iMessage, iInner)
        End Sub
    End Class

    ''' <summary>
    ''' Parameters for a stylesheet. A file parameter hands the stylesheet the URI of the file,
    ''' which it reads with document().
    ''' </summary>
    Public Class BExXSLTArgumentList
        Inherits XsltArgumentList

        Public Overloads Sub AddParam(ByVal iName As String, ByVal iValue As String)
            MyBase.AddParam(iName, "", iValue)
        End Sub

        Public Sub AddFileParam(ByVal iName As String, ByVal iFileName As String)
            MyBase.AddParam(iName, "", New Uri(Path.GetFullPath(iFileName)).AbsoluteUri)
        End Sub
    End Class

    Public Class BExXMLDoc
        Inherits XmlDocument

        Public Enum ENUMXSLTransformationType
            Standard
        End Enum

        Private mURN As String

        ''' <summary>
        ''' The document as indented text, without an XML declaration.
        ''' </summary>
        Public ReadOnly Property ToIndentString() As String
            Get
                Dim lSettings As New XmlWriterSettings()
                lSettings.Indent = True
                lSettings.OmitXmlDeclaration = True
                lSettings.ConformanceLevel = ConformanceLevel.Auto
                Dim lOut As New StringWriter()
                Using lWriter As XmlWriter = XmlWriter.Create(lOut, lSettings)
                    Me.Save(lWriter)
                End Using
                Return lOut.ToString()
            End Get
        End Property

        ''' <summary>
        ''' The document's text; a no-break space comes out as the reference &amp;#160;.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.OuterXml.Replace(ChrW(160), "&#160;")
        End Function

        Public Sub LoadFile(ByVal iFileName As String)
            Me.Load(iFileName)
        End Sub

        ''' <summary>
        ''' Like BExFileServices.StringToFile, a relative name is taken below the trace root.
        ''' </summary>
        Public Sub ToFile(ByVal iFileName As String, ByVal iIndent As Boolean)
            com.sap.bi.et.common.BExFileServices.StringToFile(iFileName, If(iIndent, Me.ToIndentString, Me.OuterXml))
        End Sub

        ''' <summary>
        ''' Applies the stylesheet iXsl to this document and returns the result.
        ''' </summary>
        Public Function Transform(ByVal iXsl As BExXMLDoc) As BExXMLDoc
            Return Transform(iXsl, Nothing, ENUMXSLTransformationType.Standard)
        End Function

        Public Function Transform(ByVal iXsl As BExXMLDoc, ByVal iArgs As BExXSLTArgumentList, ByVal iType As ENUMXSLTransformationType) As BExXMLDoc
            Dim lXslt As New XslCompiledTransform()
            lXslt.Load(iXsl, XsltSettings.TrustedXslt, New XmlUrlResolver())
            Return Run(lXslt, iArgs)
        End Function

        ''' <summary>
        ''' Applies the stylesheet file iRule; a failure comes as BExXMLServiceException.
        ''' </summary>
        Public Function TransformByRule(ByVal iRule As String, ByVal iArgs As BExXSLTArgumentList) As BExXMLDoc
            Try
                Dim lXslt As New XslCompiledTransform()
                lXslt.Load(iRule, XsltSettings.TrustedXslt, New XmlUrlResolver())
                Return Run(lXslt, iArgs)
            Catch ex As Exception
                Throw New BExXMLServiceException("Transformation " & iRule & " failed: " & ex.Message, ex)
            End Try
        End Function

        Public Sub TransformInplaceByRule(ByVal iRule As String, ByVal iArgs As BExXSLTArgumentList)
            Dim lResult As BExXMLDoc = TransformByRule(iRule, iArgs)
            Me.RemoveAll()
            Me.AppendChild(Me.ImportNode(lResult.DocumentElement, True))
        End Sub

        Private Function Run(ByVal iXslt As XslCompiledTransform, ByVal iArgs As BExXSLTArgumentList) As BExXMLDoc
            Dim lOut As New StringWriter()
            Using lWriter As XmlWriter = XmlWriter.Create(lOut, iXslt.OutputSettings)
                iXslt.Transform(Me, iArgs, lWriter, New XmlUrlResolver())
            End Using
            Dim lResult As New BExXMLDoc()
            lResult.LoadXml(lOut.ToString())
            Return lResult
        End Function

        ''' <summary>
        ''' Writes the document to a cache file, whose path becomes its URN.
        ''' </summary>
        Public Sub AssureCached()
            If mURN Is Nothing Then
                mURN = Path.Combine(Path.GetTempPath(), "BExXMLDoc_" & Guid.NewGuid().ToString("N") & ".xml")
                Me.Save(mURN)
            End If
        End Sub

        Public ReadOnly Property URN() As String
            Get
                AssureCached()
                Return mURN
            End Get
        End Property

        Public Function AsLocalURL(ByVal iURN As String) As String
            Return New Uri(Path.GetFullPath(iURN)).AbsoluteUri
        End Function
    End Class

    Public Class BExXMLShared
        ''' <summary>
        ''' Appends a deep copy of iToClone, from any document, below iParent.
        ''' </summary>
        Public Shared Sub CopyExternalNodeAndAddBelow(ByVal iParent As XmlElement, ByVal iToClone As XmlElement, ByVal i1 As Boolean, ByVal i2 As Boolean, ByVal i3 As Boolean)
            iParent.AppendChild(iParent.OwnerDocument.ImportNode(iToClone, True))
        End Sub
    End Class

End Namespace
