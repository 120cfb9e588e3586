' Builds a context menu from a compiled XML Schema element so the user can pick an element, or an
' element and one of its attributes, as a query target. fillSchemaMenu must run first: it stores
' the menu, label and tooltip, loads the schema file, and sets up the shared NamespaceManager that
' getSchemaQN and ConditionHighlighter use to turn namespace URIs into prefixes. Each menu item's
' Tag packs four fields joined by EstonianMorphology.MarkerStart: full prefixed path, local name,
' namespace and documentation. A click or a match with default_query passes those tags to
' setSeldItem, which stores the chosen paths and updates the label and tooltip.
Option Explicit On

Imports System.Xml
Imports System.Xml.Schema
Imports System.Collections
Imports System.Windows.Forms

Module xmlSchemaFuncs

    'Module-level muutujad
    Private xmlUri As String = "http://www.w3.org/XML/1998/namespace"
    'namespace URI-d
    Private xsPr As String = "xs"
    Private xsUri As String = "http://www.w3.org/2001/XMLSchema"
    Private xslPr As String = "xsl"
    Private xslUri As String = "http://www.w3.org/1999/XSL/Transform"
    Private xsPrC As String = xsPr + ":"
    ''' <summary>
    ''' The prefix under which the schema namespace is registered, so menu paths and default_query
    ''' read like "m:dok/m:P".
    ''' </summary>
    Public schemaPr As String = "m"
    Public schemaUri As String = "http://www.morphology.example/morfoloogia/xmlv2ljund"
    Public alScriptUri = "http://www.scripts.example/xml/xsl/scripts"
    Public default_query As String = schemaPr & ":dok/" & schemaPr & ":P/" _
    & schemaPr & ":L/" & schemaPr & ":S/" & schemaPr & ":mg/" & schemaPr & ":m"
    ''' <summary>
    ''' Hold the path field (field 0) of the chosen element tag and, if any, the chosen attribute
    ''' tag. seldAttrId is empty when only an element is chosen.
    ''' </summary>
    Public seldElemId As String
    Public seldAttrId As String
    Private oXsdDOM As XmlDocument
    ''' <summary>
    ''' Rebuilt on each fillSchemaMenu call for a complex element, so prefix lookups before that
    ''' call find no manager.
    ''' </summary>
    Public NamespaceManager As XmlNamespaceManager
    ''' <summary>
    ''' Set by fillSchemaMenu and later read by the click handler and setSeldItem.
    ''' </summary>
    Private menuObj As ContextMenuStrip
    Private labelObj As Label
    Private ttObj As ToolTip

    Private Sub cmsElemsMenu_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        ' Attribute items sit in an element item's drop-down, so their OwnerItem is that element
        ' item and its Tag gives the element half of the selection. Top-level items have no owner.
        If e.ClickedItem.OwnerItem IsNot Nothing Then
            setSeldItem(CStr(e.ClickedItem.OwnerItem.Tag), CStr(e.ClickedItem.Tag))
        Else
            setSeldItem(CStr(e.ClickedItem.Tag), String.Empty)
        End If
        menuObj.Hide()
    End Sub

    ''' <summary>
    ''' Both arguments are Tag strings built by fillSchemaMenu or showAllChildElems and are split on
    ''' the first character of MarkerStart. Field 0 is the path and field 3 is the documentation
    ''' text or the prefixed name.
    ''' </summary>
    Private Sub setSeldItem(ByVal elinfo As String, ByVal attrinfo As String)
        Dim elinfos() As String = elinfo.Split(CChar(EstonianMorphology.MarkerStart))
        seldElemId = elinfos(0)
        ' The label shows the documentation, not the path. The path goes into the tooltip instead.
        labelObj.Text = "<" & elinfos(3) & ">"

        ' Cleared first so that an element-only choice drops any earlier attribute choice.
        seldAttrId = String.Empty
        If attrinfo.Length > 0 Then
            Dim attrinfos() As String = attrinfo.Split(CChar(EstonianMorphology.MarkerStart))
            seldAttrId = attrinfos(0)
            labelObj.Text &= " JA @" & attrinfos(3)
            ttObj.SetToolTip(labelObj, seldAttrId)
        Else
            ttObj.SetToolTip(labelObj, seldElemId)
        End If
    End Sub

    ''' <summary>
    ''' Takes an untyped argument and calls QualifiedName late-bound, so it serves both
    ''' XmlSchemaElement and XmlSchemaAttribute.
    ''' </summary>
    Private Function getSchemaQN(ByVal schObj) As String
        Dim sPrefix = NamespaceManager.LookupPrefix(schObj.QualifiedName.Namespace)
        ' For an element "dok" in schemaUri the lookup gives "m", so the result is "m:dok". An
        ' empty prefix yields the bare local name.
        If sPrefix.Length = 0 Then
            Return schObj.QualifiedName.Name
        Else
            Return sPrefix & ":" & schObj.QualifiedName.Name
        End If
    End Function

    ''' <summary>
    ''' Clears the menu and refills it only when the element has a complex type. ElementSchemaType
    ''' is filled in only after schema compilation, so the element must come from a compiled schema
    ''' set. The element's own item comes first, then its descendants are added as flat, indented
    ''' items.
    ''' </summary>
    Public Sub fillSchemaMenu(ByVal schElem As XmlSchemaElement, _
        ByVal cms As ContextMenuStrip, ByVal displayLabel As Label, _
        ByVal formTooltip As ToolTip)
        labelObj = displayLabel
        ttObj = formTooltip
        menuObj = cms
        ' Menüü nullimise osa
        menuObj.Items.Clear()

        If schElem.ElementSchemaType.GetType Is GetType(XmlSchemaComplexType) Then
            oXsdDOM = New XmlDocument
            ' With no resolver, loading the schema file does not fetch external entities or DTDs.
            oXsdDOM.XmlResolver = Nothing
            oXsdDOM.Load(schElem.SourceUri)
            ' Built over the schema document's name table. The xml prefix used by the @xml:lang
            ' tests is predefined in XmlNamespaceManager.
            NamespaceManager = New XmlNamespaceManager(oXsdDOM.NameTable)
            NamespaceManager.AddNamespace(schemaPr, schemaUri)
            NamespaceManager.AddNamespace(xsPr, xsUri)
            NamespaceManager.AddNamespace(xslPr, xslUri)
            Dim elemTip As XmlSchemaComplexType = schElem.ElementSchemaType
            ' Alustame menüü printimist
            'UPDATE 2008-10-15: salvestame menüüobjektis juba omaduste väärtused
            Dim objMenuItemProp As Object
            Dim sNameProp, sMinMaxOccsProp, sDocuProp, sXpathProp As String
            Dim sElemTagProp, sAtrvPathProp, sAtrvTagProp As String
            Dim menuElemItem As ToolStripMenuItem
            Dim descElem As XmlElement

            ' Finds the first xs:element with this name anywhere in the schema file, so same-named
            ' declarations share one documentation text. If none exists in the app language, the
            ' prefixed name is shown instead.
            sXpathProp = ".//" & xsPrC & "element[@name = '" & schElem.QualifiedName.Name _
                & "']/" & xsPrC & "annotation/" & xsPrC & "documentation[@xml:lang = '" & EstonianMorphology.appLang & "']"
            descElem = oXsdDOM.DocumentElement.SelectSingleNode(sXpathProp, NamespaceManager)
            sNameProp = getSchemaQN(schElem)

            If descElem IsNot Nothing Then
                sDocuProp = descElem.InnerText
            Else
                sDocuProp = sNameProp
            End If

            ' For minOccurs 0 and maxOccurs unbounded the text is "[0, ∞]". For 1 and 1 it is "[1,
            ' 1]".
            sMinMaxOccsProp = "[" & schElem.MinOccursString & ", "
            If schElem.MaxOccursString = "unbounded" Then
                sMinMaxOccsProp &= "∞]"
            Else
                sMinMaxOccsProp &= schElem.MaxOccursString & "]"
            End If

            menuElemItem = menuObj.Items.Add("<" & sNameProp & "> " & sMinMaxOccsProp & " - " & sDocuProp)
            menuElemItem.ToolTipText = sNameProp
            ' The top element's path is just its prefixed name, such as "m:dok".
            sElemTagProp = sNameProp & EstonianMorphology.MarkerStart & schElem.QualifiedName.Name & EstonianMorphology.MarkerStart _
                & schElem.QualifiedName.Namespace & EstonianMorphology.MarkerStart & sDocuProp
            menuElemItem.Tag = sElemTagProp
            If sNameProp = default_query Then setSeldItem(sElemTagProp, String.Empty)

            Dim elemAtrvesEnum As IDictionaryEnumerator
            Dim elemAtrv As XmlSchemaAttribute
            ' Attributes become drop-down sub-items, and the handler is attached to that drop-down
            ' because its clicks do not reach the menu's own ItemClicked.
            If elemTip.AttributeUses.Count > 0 Then
                AddHandler menuElemItem.DropDownItemClicked, AddressOf cmsElemsMenu_ItemClicked
                elemAtrvesEnum = elemTip.AttributeUses.GetEnumerator
                While elemAtrvesEnum.MoveNext
                    elemAtrv = CType(elemAtrvesEnum.Value, XmlSchemaAttribute)
                    sXpathProp = ".//" & xsPrC & "attribute[@name = '" & elemAtrv.QualifiedName.Name _
                        & "']/" & xsPrC & "annotation/" & xsPrC & "documentation[@xml:lang = '" & EstonianMorphology.appLang & "']"
                    descElem = oXsdDOM.DocumentElement.SelectSingleNode(sXpathProp, NamespaceManager)
                    objMenuItemProp = getSchemaQN(elemAtrv)

                    If descElem IsNot Nothing Then
                        sDocuProp = descElem.InnerText
                    Else
                        sDocuProp = objMenuItemProp
                    End If

                    ' Eight spaces stand in for "[obl]" on optional attributes so the names line
                    ' up.
                    Dim sAtbOblProp As String = Space(8)
                    If elemAtrv.Use = XmlSchemaUse.Required Then sAtbOblProp = "[obl]"
                    Dim menuAttrItem As ToolStripMenuItem = menuElemItem.DropDownItems.Add(sAtbOblProp & " @" _
                    & objMenuItemProp & " - " & sDocuProp)
                    sAtrvPathProp = sNameProp & "/@" & objMenuItemProp
                    menuAttrItem.ToolTipText = sAtrvPathProp
                    sAtrvTagProp = sAtrvPathProp & EstonianMorphology.MarkerStart & elemAtrv.QualifiedName.Name & EstonianMorphology.MarkerStart _
                        & elemAtrv.QualifiedName.Namespace & EstonianMorphology.MarkerStart & sDocuProp
                    menuAttrItem.Tag = sAtrvTagProp
                    If sAtrvPathProp = default_query Then
                        setSeldItem(sElemTagProp, sAtrvTagProp)
                    End If
                End While
            End If

            ' Content types above 1 are element-only and mixed content. Only sequence particles
            ' are walked, so children under a choice or all group are not listed.
            If CInt(elemTip.ContentType) > 1 Then
                If elemTip.ContentTypeParticle.GetType Is GetType(XmlSchemaSequence) Then
                    showAllChildElems(schElem, sNameProp, 1)
                End If
            End If
            ' Lahtiklikkamise lubamine
            AddHandler menuObj.ItemClicked, AddressOf cmsElemsMenu_ItemClicked
        End If
    End Sub

    ''' <summary>
    ''' Adds each child element of a sequence to the top-level menu, indented by depth × 8 spaces.
    ''' Each item's path extends fullPath, so the third level reads like "m:dok/m:P/m:L".
    ''' </summary>
    Private Sub showAllChildElems(ByVal schElem As XmlSchemaElement, ByVal fullPath As String, _
        ByVal depth As Short)

        ' The prefixed names on the path so far, each between "/", such as "/m:dok/m:P/".
        Dim sParentPath As String = "/" & fullPath & "/"
        Dim elemTip As XmlSchemaComplexType = CType(schElem.ElementSchemaType, XmlSchemaComplexType)
        ' The caller has already checked that the content particle is a sequence.
        Dim elemSeq As XmlSchemaSequence = elemTip.ContentTypeParticle
        Dim elemSeqItem As XmlSchemaObject

        For Each elemSeqItem In elemSeq.Items
            If elemSeqItem.GetType Is GetType(XmlSchemaElement) Then
                Dim elem As XmlSchemaElement = CType(elemSeqItem, XmlSchemaElement)
                'add item into the menu here
                Dim objMenuItemProp As Object
                Dim sNameProp, sMinMaxOccsProp, sDocuProp, sXpathProp As String
                Dim menuElemItem As ToolStripMenuItem
                Dim descElem As XmlElement

                objMenuItemProp = getSchemaQN(elem)

                sXpathProp = ".//" & xsPrC & "element[@name = '" & elem.QualifiedName.Name _
                    & "']/" & xsPrC & "annotation/" & xsPrC & "documentation[@xml:lang = '" & EstonianMorphology.appLang & "']"
                descElem = oXsdDOM.DocumentElement.SelectSingleNode(sXpathProp, NamespaceManager)

                If descElem IsNot Nothing Then
                    sDocuProp = descElem.InnerText
                Else
                    sDocuProp = objMenuItemProp
                End If

                sMinMaxOccsProp = "[" & elem.MinOccursString & ", "
                If elem.MaxOccursString = "unbounded" Then
                    sMinMaxOccsProp &= "∞]"
                Else
                    sMinMaxOccsProp &= elem.MaxOccursString & "]"
                End If

                ' Items are indented by nesting depth: depth 1 gives 8 spaces, depth 2 gives 16.
                menuElemItem = menuObj.Items.Add(Space(depth * 8) & "<" & objMenuItemProp & "> " _
                & sMinMaxOccsProp & " - " & sDocuProp)
                sNameProp = fullPath & "/" & objMenuItemProp
                menuElemItem.ToolTipText = sNameProp
                ' From here sDocuProp holds the element's whole Tag string, not its documentation.
                ' The setSeldItem calls below rely on that to pass the element half of the
                ' selection.
                sDocuProp = sNameProp & EstonianMorphology.MarkerStart & elem.QualifiedName.Name & EstonianMorphology.MarkerStart _
                    & elem.QualifiedName.Namespace & EstonianMorphology.MarkerStart & sDocuProp
                menuElemItem.Tag = sDocuProp
                If sNameProp = default_query Then setSeldItem(sDocuProp, String.Empty)

                ' Elements with a simple type get only their own item, with no attributes or
                ' children.
                If elem.ElementSchemaType.GetType Is GetType(XmlSchemaComplexType) Then
                    Dim elemItemTip As XmlSchemaComplexType = elem.ElementSchemaType
                    If elemItemTip.AttributeUses.Count > 0 Then
                        AddHandler menuElemItem.DropDownItemClicked, AddressOf cmsElemsMenu_ItemClicked
                        Dim elemAtrvesEnum As IDictionaryEnumerator = elemItemTip.AttributeUses.GetEnumerator
                        Dim elemAtrv As XmlSchemaAttribute
                        Dim objAtrvMenuItemProp As Object
                        Dim sAtrvNameProp, sAtrvDocuProp, sAtrvSeldProp, sAtrvXpathProp As String
                        Dim descAtrvElem As XmlElement
                        Dim menuAttrItem As ToolStripMenuItem
                        While elemAtrvesEnum.MoveNext
                            elemAtrv = CType(elemAtrvesEnum.Value, XmlSchemaAttribute)

                            sAtrvXpathProp = ".//" & xsPrC & "attribute[@name = '" & elemAtrv.QualifiedName.Name _
                                & "']/" & xsPrC & "annotation/" & xsPrC & "documentation[@xml:lang = '" & EstonianMorphology.appLang & "']"
                            descAtrvElem = oXsdDOM.DocumentElement.SelectSingleNode(sAtrvXpathProp, NamespaceManager)
                            objAtrvMenuItemProp = getSchemaQN(elemAtrv)

                            If descAtrvElem IsNot Nothing Then
                                sAtrvDocuProp = descAtrvElem.InnerText
                            Else
                                sAtrvDocuProp = objAtrvMenuItemProp
                            End If

                            Dim sAtbOblProp As String = Space(8)
                            If elemAtrv.Use = XmlSchemaUse.Required Then sAtbOblProp = "[obl]"
                            menuAttrItem = menuElemItem.DropDownItems.Add(sAtbOblProp & " @" _
                            & objAtrvMenuItemProp & " - " & sAtrvDocuProp)
                            sAtrvNameProp = sNameProp & "/@" & objAtrvMenuItemProp
                            menuAttrItem.ToolTipText = sAtrvNameProp
                            sAtrvSeldProp = sAtrvNameProp & EstonianMorphology.MarkerStart _
                               & elemAtrv.QualifiedName.Name & EstonianMorphology.MarkerStart _
                               & elemAtrv.QualifiedName.Namespace & EstonianMorphology.MarkerStart & sAtrvDocuProp
                            menuAttrItem.Tag = sAtrvSeldProp
                            ' Preselects the parent element together with this attribute when the
                            ' attribute's path equals default_query.
                            If sAtrvNameProp = default_query Then setSeldItem(sDocuProp, sAtrvSeldProp)
                        End While
                    End If
                    ' An element already on the path is listed but not walked again, so an element
                    ' that contains itself, directly or through another one, ends the recursion.
                    If CInt(elemItemTip.ContentType) > 1 _
                    AndAlso elemItemTip.ContentTypeParticle.GetType Is GetType(XmlSchemaSequence) _
                    AndAlso sParentPath.IndexOf("/" & objMenuItemProp & "/") < 0 Then _
                        showAllChildElems(elem, sNameProp, CShort(depth + 1))
                End If
            ElseIf elemSeqItem.GetType Is GetType(XmlSchemaAny) Then
                ' hetkel teda ei oska
            End If
        Next elemSeqItem
    End Sub
End Module
