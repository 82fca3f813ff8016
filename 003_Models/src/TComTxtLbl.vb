' Shows text in the txtData box and can format it from a small tag markup. SetTagText parses the
' string as children of a root XML element and passes each top-level node to pAddTextByTag. That
' method appends the node's text, then formats that span by tag name (b, i, or font with size,
' color and style attributes). pSwapFont disposes the intermediate fonts it replaces, but never
' the box's own font. BgWhite switches the box background between white and the control's
' background colour.
Imports System.Xml

Public Class TComTxtLbl
   Inherits TComCtrlDef

#Region " Overrides Property from TCmpBse "
   Public Overrides Property Text() As String
      Set(ByVal value As String)
         Me.txtData.Text = value
      End Set
      Get
         Return Me.txtData.Text
      End Get
   End Property
#End Region

   Public Property BgWhite() As Boolean
      Set(ByVal value As Boolean)
         ' Reports True only when the background is exactly Color.White, so a control whose own
         ' BackColor is white still reads True after being set to False.
         If value = True Then
            Me.txtData.BackColor = Color.White
         Else
            Me.txtData.BackColor = Me.BackColor
         End If
      End Set
      Get
         If Me.txtData.BackColor = Color.White Then
            Return True
         Else
            Return False
         End If
      End Get
   End Property

   Public Sub SetTagText(ByVal v_sTagText As String)
      ' Clears first, so each call replaces the text instead of adding to it.
      Me.txtData.Text = ""

      Dim oXmlDoc As New XmlDocument
      Dim oXmlElm As XmlElement
      oXmlElm = oXmlDoc.CreateElement("root")
      ' The root element lets the input hold several sibling tags and bare text; "a<b>bold</b>c"
      ' yields three children: text "a", element b and text "c".
      oXmlElm.InnerXml = v_sTagText

      Dim oXmlNdeLst As XmlNodeList = oXmlElm.ChildNodes
      Dim idx As Integer
      For idx = 0 To oXmlNdeLst.Count - 1
         pAddTextByTag(oXmlNdeLst(idx))
      Next
      oXmlNdeLst = Nothing
   End Sub

   Private Sub pAddTextByTag(ByVal v_oXmlElm As XmlNode)
      Dim iInsertStart As Integer = 0

      ' The span starts at the length before appending, so the Select below covers exactly the new
      ' text.
      iInsertStart = Me.txtData.TextLength
      Me.txtData.AppendText(v_oXmlElm.InnerText)

      ' 属性がある場合の処理
      If Not IsNothing(v_oXmlElm.Attributes) Then
         With Me.txtData
            Dim oCurFont As Font = .Font

            .Select(iInsertStart, v_oXmlElm.InnerText.Length)

            Dim sTextName As String = v_oXmlElm.Name.ToLower
            ' b and i replace the whole style, and a nested element's text is formatted as part of
            ' its outer tag's single span.
            If sTextName = "b" Then ' 太字
               oCurFont = New System.Drawing.Font(oCurFont.Name, oCurFont.Size, Drawing.FontStyle.Bold)
            ElseIf sTextName = "i" Then ' イタリック
               oCurFont = New System.Drawing.Font(oCurFont.Name, oCurFont.Size, Drawing.FontStyle.Italic)
            ElseIf sTextName = "font" Then
               Dim oAttrColl As XmlAttributeCollection = v_oXmlElm.Attributes
               For attr As Integer = 0 To oAttrColl.Count - 1
                  Dim oAttr As XmlAttribute = oAttrColl(attr)
                  Dim sAttrName As String = oAttr.Name.ToLower

                  Select Case sAttrName
                     Case "size"
                        ' The size value must parse as an integer, or Integer.Parse throws.
                        oCurFont = pSwapFont(oCurFont, New System.Drawing.Font(oCurFont.Name, Integer.Parse(oAttr.InnerText), oCurFont.Style))
                     Case "color"
                        .SelectionColor = Color.FromName(oAttr.InnerText)
                     Case "style"
                        Select Case oAttr.InnerText.ToLower
                           Case "bold"
                              oCurFont = pSwapFont(oCurFont, New System.Drawing.Font(oCurFont.Name, oCurFont.Size, Drawing.FontStyle.Bold))
                           Case "italic"
                              oCurFont = pSwapFont(oCurFont, New System.Drawing.Font(oCurFont.Name, oCurFont.Size, Drawing.FontStyle.Italic))
                        End Select
                  End Select
               Next
            End If

            .SelectionFont = oCurFont

            ' Collapsing the selection to the end and restoring the default font and colour makes
            ' the next appended text start unformatted.
            .Select(.TextLength, 0)
            .SelectionFont = .Font
            .SelectionColor = .ForeColor
         End With
      End If
   End Sub

   Private Function pSwapFont(ByVal v_oOld As Font, ByVal v_oNew As Font) As Font
      ' Fonts created here are disposed when replaced, but the box's own font stays in use.
      If Not v_oOld Is Me.txtData.Font Then
         v_oOld.Dispose()
      End If
      Return v_oNew
   End Function

   Private Sub TComTxtLbl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      Me.txtData.Size = Me.ClientRectangle.Size
   End Sub
End Class
