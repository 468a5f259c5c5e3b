' The IDE stand-in's code elements: CodeNamespace; CodeType for classes, modules, structures,
' interfaces, enums and delegates; CodeMember for functions, properties and variables;
' CodeParameter; and CodeTypeRef. The shared part is CodeNode (CodeModel.Syntax.vb).

Public Class CodeNamespace
    Inherits CodeNode
    Implements EnvDTE.CodeNamespace
    Implements EnvDTE.CodeElement

    Public Sub New(ByVal model As FileCodeModel, ByVal path As Integer(), ByVal owner As Object)
        MyBase.New(model, path, owner)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return Point(Part, False)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return Point(Part, True)
    End Function

    ''' <summary>
    ''' AddNamespace, AddClass, AddInterface, AddStruct, AddEnum, AddDelegate and Remove all throw
    ''' NotImplementedException in this stub, so nothing is ever written to the file, whereas the
    ''' IDE's CodeNamespace inserts or deletes the code and returns the new element.
    ''' </summary>
    Public Function AddNamespace(ByVal [Name] As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeNamespace Implements EnvDTE.CodeNamespace.AddNamespace
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeClass Implements EnvDTE.CodeNamespace.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddInterface(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeInterface Implements EnvDTE.CodeNamespace.AddInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeStruct Implements EnvDTE.CodeNamespace.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeEnum Implements EnvDTE.CodeNamespace.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeDelegate Implements EnvDTE.CodeNamespace.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub Remove(ByVal Element As Object) Implements EnvDTE.CodeNamespace.Remove
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeNamespace.DTE, EnvDTE.CodeElement.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    ''' <summary>
    ''' Collection throws here, while the IDE returns the CodeElements collection that holds this
    ''' element.
    ''' </summary>
    Public ReadOnly Property Collection() As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Collection, EnvDTE.CodeElement.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' Name can be read, but setting it throws in every element class of this stub, where the IDE
    ''' renames the element in the source.
    ''' </summary>
    Public Property [Name]() As String Implements EnvDTE.CodeNamespace.[Name], EnvDTE.CodeElement.[Name]
        Get
            Return CodeSyntax.NameText(Node)
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName() As String Implements EnvDTE.CodeNamespace.FullName, EnvDTE.CodeElement.FullName
        Get
            Return QualifiedName()
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.CodeNamespace.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return Model.Document.ProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind() As EnvDTE.vsCMElement Implements EnvDTE.CodeNamespace.Kind, EnvDTE.CodeElement.Kind
        Get
            Return CodeSyntax.KindOf(Node)
        End Get
    End Property

    Public ReadOnly Property IsCodeType() As Boolean Implements EnvDTE.CodeNamespace.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' InfoLocation throws in this stub, while the IDE reports whether the element comes from the
    ''' project or from an external assembly.
    ''' </summary>
    Public ReadOnly Property InfoLocation() As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeNamespace.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Children() As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Children, EnvDTE.CodeElement.Children
        Get
            Return Elements()
        End Get
    End Property

    Public ReadOnly Property Language() As String Implements EnvDTE.CodeNamespace.Language, EnvDTE.CodeElement.Language
        Get
            Return LanguageGuid()
        End Get
    End Property

    Public ReadOnly Property StartPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, False)
        End Get
    End Property

    Public ReadOnly Property EndPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeNamespace.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, True)
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.CodeNamespace.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeNamespace.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.CodeNamespace.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.CodeNamespace.[Parent]
        Get
            Return Owner
        End Get
    End Property

    Public ReadOnly Property Members() As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Members
        Get
            Return Elements()
        End Get
    End Property

    ''' <summary>
    ''' DocComment and Comment throw on get and set here and in each class below that has them,
    ''' while the IDE reads and rewrites the comment text around the element.
    ''' </summary>
    Public Property DocComment() As String Implements EnvDTE.CodeNamespace.DocComment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Comment() As String Implements EnvDTE.CodeNamespace.Comment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

''' <summary>
''' One CodeType object stands for classes, structures, interfaces, enums and delegates alike, so a
''' TypeOf test or cast against EnvDTE.CodeClass succeeds on an enum here, unlike the IDE, where
''' each kind is a separate element class. Kind, read from the syntax, is what tells them apart.
''' </summary>
Public Class CodeType
    Inherits CodeNode
    Implements EnvDTE.CodeClass
    Implements EnvDTE.CodeStruct
    Implements EnvDTE.CodeInterface
    Implements EnvDTE.CodeEnum
    Implements EnvDTE.CodeDelegate
    Implements EnvDTE.CodeType
    Implements EnvDTE.CodeElement

    Public Sub New(ByVal model As FileCodeModel, ByVal path As Integer(), ByVal owner As Object)
        MyBase.New(model, path, owner)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeClass.GetStartPoint, EnvDTE.CodeStruct.GetStartPoint, EnvDTE.CodeInterface.GetStartPoint, EnvDTE.CodeEnum.GetStartPoint, EnvDTE.CodeDelegate.GetStartPoint, EnvDTE.CodeType.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return Point(Part, False)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeClass.GetEndPoint, EnvDTE.CodeStruct.GetEndPoint, EnvDTE.CodeInterface.GetEndPoint, EnvDTE.CodeEnum.GetEndPoint, EnvDTE.CodeDelegate.GetEndPoint, EnvDTE.CodeType.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return Point(Part, True)
    End Function

    ''' <summary>
    ''' Every Add and Remove member of CodeType throws NotImplementedException, while the IDE
    ''' applies such edits to the source text.
    ''' </summary>
    Public Function AddBase(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeElement Implements EnvDTE.CodeClass.AddBase, EnvDTE.CodeStruct.AddBase, EnvDTE.CodeInterface.AddBase, EnvDTE.CodeEnum.AddBase, EnvDTE.CodeDelegate.AddBase, EnvDTE.CodeType.AddBase
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal [Name] As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE.CodeClass.AddAttribute, EnvDTE.CodeStruct.AddAttribute, EnvDTE.CodeInterface.AddAttribute, EnvDTE.CodeEnum.AddAttribute, EnvDTE.CodeDelegate.AddAttribute, EnvDTE.CodeType.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveBase(ByVal Element As Object) Implements EnvDTE.CodeClass.RemoveBase, EnvDTE.CodeStruct.RemoveBase, EnvDTE.CodeInterface.RemoveBase, EnvDTE.CodeEnum.RemoveBase, EnvDTE.CodeDelegate.RemoveBase, EnvDTE.CodeType.RemoveBase
        Throw New NotImplementedException()
    End Sub

    Public Sub RemoveMember(ByVal Element As Object) Implements EnvDTE.CodeClass.RemoveMember, EnvDTE.CodeStruct.RemoveMember, EnvDTE.CodeInterface.RemoveMember, EnvDTE.CodeEnum.RemoveMember, EnvDTE.CodeDelegate.RemoveMember, EnvDTE.CodeType.RemoveMember
        Throw New NotImplementedException()
    End Sub

    Public Function AddImplementedInterface(ByVal Base As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeInterface Implements EnvDTE.CodeClass.AddImplementedInterface, EnvDTE.CodeStruct.AddImplementedInterface
        Throw New NotImplementedException()
    End Function

    Public Function AddFunction(ByVal [Name] As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault, Optional ByVal Location As Object = Nothing) As EnvDTE.CodeFunction Implements EnvDTE.CodeClass.AddFunction, EnvDTE.CodeStruct.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddVariable(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault, Optional ByVal Location As Object = Nothing) As EnvDTE.CodeVariable Implements EnvDTE.CodeClass.AddVariable, EnvDTE.CodeStruct.AddVariable
        Throw New NotImplementedException()
    End Function

    Public Function AddProperty(ByVal GetterName As String, ByVal PutterName As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault, Optional ByVal Location As Object = Nothing) As EnvDTE.CodeProperty Implements EnvDTE.CodeClass.AddProperty, EnvDTE.CodeStruct.AddProperty, EnvDTE.CodeInterface.AddProperty
        Throw New NotImplementedException()
    End Function

    Public Function AddClass(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeClass Implements EnvDTE.CodeClass.AddClass, EnvDTE.CodeStruct.AddClass
        Throw New NotImplementedException()
    End Function

    Public Function AddStruct(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeStruct Implements EnvDTE.CodeClass.AddStruct, EnvDTE.CodeStruct.AddStruct
        Throw New NotImplementedException()
    End Function

    Public Function AddEnum(ByVal [Name] As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeEnum Implements EnvDTE.CodeClass.AddEnum, EnvDTE.CodeStruct.AddEnum
        Throw New NotImplementedException()
    End Function

    Public Function AddDelegate(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeDelegate Implements EnvDTE.CodeClass.AddDelegate, EnvDTE.CodeStruct.AddDelegate
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveInterface(ByVal Element As Object) Implements EnvDTE.CodeClass.RemoveInterface, EnvDTE.CodeStruct.RemoveInterface
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeClass.DTE, EnvDTE.CodeStruct.DTE, EnvDTE.CodeInterface.DTE, EnvDTE.CodeEnum.DTE, EnvDTE.CodeDelegate.DTE, EnvDTE.CodeType.DTE, EnvDTE.CodeElement.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.Collection, EnvDTE.CodeStruct.Collection, EnvDTE.CodeInterface.Collection, EnvDTE.CodeEnum.Collection, EnvDTE.CodeDelegate.Collection, EnvDTE.CodeType.Collection, EnvDTE.CodeElement.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Name]() As String Implements EnvDTE.CodeClass.[Name], EnvDTE.CodeStruct.[Name], EnvDTE.CodeInterface.[Name], EnvDTE.CodeEnum.[Name], EnvDTE.CodeDelegate.[Name], EnvDTE.CodeType.[Name], EnvDTE.CodeElement.[Name]
        Get
            Return CodeSyntax.NameText(Node)
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName() As String Implements EnvDTE.CodeClass.FullName, EnvDTE.CodeStruct.FullName, EnvDTE.CodeInterface.FullName, EnvDTE.CodeEnum.FullName, EnvDTE.CodeDelegate.FullName, EnvDTE.CodeType.FullName, EnvDTE.CodeElement.FullName
        Get
            Return QualifiedName()
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.CodeClass.ProjectItem, EnvDTE.CodeStruct.ProjectItem, EnvDTE.CodeInterface.ProjectItem, EnvDTE.CodeEnum.ProjectItem, EnvDTE.CodeDelegate.ProjectItem, EnvDTE.CodeType.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return Model.Document.ProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind() As EnvDTE.vsCMElement Implements EnvDTE.CodeClass.Kind, EnvDTE.CodeStruct.Kind, EnvDTE.CodeInterface.Kind, EnvDTE.CodeEnum.Kind, EnvDTE.CodeDelegate.Kind, EnvDTE.CodeType.Kind, EnvDTE.CodeElement.Kind
        Get
            Return CodeSyntax.KindOf(Node)
        End Get
    End Property

    Public ReadOnly Property IsCodeType() As Boolean Implements EnvDTE.CodeClass.IsCodeType, EnvDTE.CodeStruct.IsCodeType, EnvDTE.CodeInterface.IsCodeType, EnvDTE.CodeEnum.IsCodeType, EnvDTE.CodeDelegate.IsCodeType, EnvDTE.CodeType.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property InfoLocation() As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeClass.InfoLocation, EnvDTE.CodeStruct.InfoLocation, EnvDTE.CodeInterface.InfoLocation, EnvDTE.CodeEnum.InfoLocation, EnvDTE.CodeDelegate.InfoLocation, EnvDTE.CodeType.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Children() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.Children, EnvDTE.CodeStruct.Children, EnvDTE.CodeInterface.Children, EnvDTE.CodeEnum.Children, EnvDTE.CodeDelegate.Children, EnvDTE.CodeType.Children, EnvDTE.CodeElement.Children
        Get
            Return Elements()
        End Get
    End Property

    Public ReadOnly Property Language() As String Implements EnvDTE.CodeClass.Language, EnvDTE.CodeStruct.Language, EnvDTE.CodeInterface.Language, EnvDTE.CodeEnum.Language, EnvDTE.CodeDelegate.Language, EnvDTE.CodeType.Language, EnvDTE.CodeElement.Language
        Get
            Return LanguageGuid()
        End Get
    End Property

    Public ReadOnly Property StartPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeClass.StartPoint, EnvDTE.CodeStruct.StartPoint, EnvDTE.CodeInterface.StartPoint, EnvDTE.CodeEnum.StartPoint, EnvDTE.CodeDelegate.StartPoint, EnvDTE.CodeType.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, False)
        End Get
    End Property

    Public ReadOnly Property EndPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeClass.EndPoint, EnvDTE.CodeStruct.EndPoint, EnvDTE.CodeInterface.EndPoint, EnvDTE.CodeEnum.EndPoint, EnvDTE.CodeDelegate.EndPoint, EnvDTE.CodeType.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, True)
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.CodeClass.ExtenderNames, EnvDTE.CodeStruct.ExtenderNames, EnvDTE.CodeInterface.ExtenderNames, EnvDTE.CodeEnum.ExtenderNames, EnvDTE.CodeDelegate.ExtenderNames, EnvDTE.CodeType.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeClass.Extender, EnvDTE.CodeStruct.Extender, EnvDTE.CodeInterface.Extender, EnvDTE.CodeEnum.Extender, EnvDTE.CodeDelegate.Extender, EnvDTE.CodeType.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.CodeClass.ExtenderCATID, EnvDTE.CodeStruct.ExtenderCATID, EnvDTE.CodeInterface.ExtenderCATID, EnvDTE.CodeEnum.ExtenderCATID, EnvDTE.CodeDelegate.ExtenderCATID, EnvDTE.CodeType.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.CodeClass.[Parent], EnvDTE.CodeStruct.[Parent], EnvDTE.CodeInterface.[Parent], EnvDTE.CodeEnum.[Parent], EnvDTE.CodeDelegate.[Parent], EnvDTE.CodeType.[Parent]
        Get
            Return Owner
        End Get
    End Property

    ''' <summary>
    ''' Namespace, Bases, Attributes, IsDerivedFrom, DerivedTypes, ImplementedInterfaces and
    ''' IsAbstract throw here, whereas the IDE answers them from the type's declaration. What this
    ''' stub does answer, such as name, kind, access and type text, is read from the syntax.
    ''' </summary>
    Public ReadOnly Property [Namespace]() As EnvDTE.CodeNamespace Implements EnvDTE.CodeClass.[Namespace], EnvDTE.CodeStruct.[Namespace], EnvDTE.CodeInterface.[Namespace], EnvDTE.CodeEnum.[Namespace], EnvDTE.CodeDelegate.[Namespace], EnvDTE.CodeType.[Namespace]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Bases() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.Bases, EnvDTE.CodeStruct.Bases, EnvDTE.CodeInterface.Bases, EnvDTE.CodeEnum.Bases, EnvDTE.CodeDelegate.Bases, EnvDTE.CodeType.Bases
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Members() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.Members, EnvDTE.CodeStruct.Members, EnvDTE.CodeInterface.Members, EnvDTE.CodeEnum.Members, EnvDTE.CodeDelegate.Members, EnvDTE.CodeType.Members
        Get
            Return Elements()
        End Get
    End Property

    Public Property Access() As EnvDTE.vsCMAccess Implements EnvDTE.CodeClass.Access, EnvDTE.CodeStruct.Access, EnvDTE.CodeInterface.Access, EnvDTE.CodeEnum.Access, EnvDTE.CodeDelegate.Access, EnvDTE.CodeType.Access
        Get
            Return CodeSyntax.AccessOf(Node)
        End Get
        Set(ByVal value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.Attributes, EnvDTE.CodeStruct.Attributes, EnvDTE.CodeInterface.Attributes, EnvDTE.CodeEnum.Attributes, EnvDTE.CodeDelegate.Attributes, EnvDTE.CodeType.Attributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property DocComment() As String Implements EnvDTE.CodeClass.DocComment, EnvDTE.CodeStruct.DocComment, EnvDTE.CodeInterface.DocComment, EnvDTE.CodeEnum.DocComment, EnvDTE.CodeDelegate.DocComment, EnvDTE.CodeType.DocComment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Comment() As String Implements EnvDTE.CodeClass.Comment, EnvDTE.CodeStruct.Comment, EnvDTE.CodeInterface.Comment, EnvDTE.CodeEnum.Comment, EnvDTE.CodeDelegate.Comment, EnvDTE.CodeType.Comment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property IsDerivedFrom(ByVal FullName As String) As Boolean Implements EnvDTE.CodeClass.IsDerivedFrom, EnvDTE.CodeStruct.IsDerivedFrom, EnvDTE.CodeInterface.IsDerivedFrom, EnvDTE.CodeEnum.IsDerivedFrom, EnvDTE.CodeDelegate.IsDerivedFrom, EnvDTE.CodeType.IsDerivedFrom
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property DerivedTypes() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.DerivedTypes, EnvDTE.CodeStruct.DerivedTypes, EnvDTE.CodeInterface.DerivedTypes, EnvDTE.CodeEnum.DerivedTypes, EnvDTE.CodeDelegate.DerivedTypes, EnvDTE.CodeType.DerivedTypes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ImplementedInterfaces() As EnvDTE.CodeElements Implements EnvDTE.CodeClass.ImplementedInterfaces, EnvDTE.CodeStruct.ImplementedInterfaces
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property IsAbstract() As Boolean Implements EnvDTE.CodeClass.IsAbstract, EnvDTE.CodeStruct.IsAbstract
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Function AddFunction(ByVal [Name] As String, ByVal Kind As EnvDTE.vsCMFunction, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeFunction Implements EnvDTE.CodeInterface.AddFunction
        Throw New NotImplementedException()
    End Function

    Public Function AddMember(ByVal [Name] As String, Optional ByVal Value As Object = Nothing, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeVariable Implements EnvDTE.CodeEnum.AddMember
        Throw New NotImplementedException()
    End Function

    Public Function AddParameter(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeParameter Implements EnvDTE.CodeDelegate.AddParameter
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveParameter(ByVal Element As Object) Implements EnvDTE.CodeDelegate.RemoveParameter
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' BaseClass and Prototype throw here, while the IDE returns the delegate's base class and a
    ''' signature string shaped by Flags.
    ''' </summary>
    Public ReadOnly Property BaseClass() As EnvDTE.CodeClass Implements EnvDTE.CodeDelegate.BaseClass
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE.CodeDelegate.Prototype
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Type]() As EnvDTE.CodeTypeRef Implements EnvDTE.CodeDelegate.[Type]
        Get
            Return New CodeTypeRef(CodeSyntax.TypeText(Node))
        End Get
        Set(ByVal value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parameters() As EnvDTE.CodeElements Implements EnvDTE.CodeDelegate.Parameters
        Get
            Return Elements()
        End Get
    End Property

End Class

''' <summary>
''' Functions, properties and variables share this one class, so a cast to CodeProperty succeeds on
''' a method here, unlike the IDE. Only Kind tells them apart.
''' </summary>
Public Class CodeMember
    Inherits CodeNode
    Implements EnvDTE.CodeFunction
    Implements EnvDTE.CodeProperty
    Implements EnvDTE.CodeVariable
    Implements EnvDTE.CodeElement

    Public Sub New(ByVal model As FileCodeModel, ByVal path As Integer(), ByVal owner As Object)
        MyBase.New(model, path, owner)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeFunction.GetStartPoint, EnvDTE.CodeProperty.GetStartPoint, EnvDTE.CodeVariable.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return Point(Part, False)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeFunction.GetEndPoint, EnvDTE.CodeProperty.GetEndPoint, EnvDTE.CodeVariable.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return Point(Part, True)
    End Function

    Public Function AddParameter(ByVal [Name] As String, ByVal [Type] As Object, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeParameter Implements EnvDTE.CodeFunction.AddParameter
        Throw New NotImplementedException()
    End Function

    Public Function AddAttribute(ByVal [Name] As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE.CodeFunction.AddAttribute, EnvDTE.CodeProperty.AddAttribute, EnvDTE.CodeVariable.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public Sub RemoveParameter(ByVal Element As Object) Implements EnvDTE.CodeFunction.RemoveParameter
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeFunction.DTE, EnvDTE.CodeProperty.DTE, EnvDTE.CodeVariable.DTE, EnvDTE.CodeElement.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.CodeElements Implements EnvDTE.CodeFunction.Collection, EnvDTE.CodeProperty.Collection, EnvDTE.CodeVariable.Collection, EnvDTE.CodeElement.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Name]() As String Implements EnvDTE.CodeFunction.[Name], EnvDTE.CodeProperty.[Name], EnvDTE.CodeVariable.[Name], EnvDTE.CodeElement.[Name]
        Get
            Return CodeSyntax.NameText(Node)
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName() As String Implements EnvDTE.CodeFunction.FullName, EnvDTE.CodeProperty.FullName, EnvDTE.CodeVariable.FullName, EnvDTE.CodeElement.FullName
        Get
            Return QualifiedName()
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.CodeFunction.ProjectItem, EnvDTE.CodeProperty.ProjectItem, EnvDTE.CodeVariable.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return Model.Document.ProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind() As EnvDTE.vsCMElement Implements EnvDTE.CodeFunction.Kind, EnvDTE.CodeProperty.Kind, EnvDTE.CodeVariable.Kind, EnvDTE.CodeElement.Kind
        Get
            Return CodeSyntax.KindOf(Node)
        End Get
    End Property

    Public ReadOnly Property IsCodeType() As Boolean Implements EnvDTE.CodeFunction.IsCodeType, EnvDTE.CodeProperty.IsCodeType, EnvDTE.CodeVariable.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property InfoLocation() As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeFunction.InfoLocation, EnvDTE.CodeProperty.InfoLocation, EnvDTE.CodeVariable.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Children() As EnvDTE.CodeElements Implements EnvDTE.CodeFunction.Children, EnvDTE.CodeProperty.Children, EnvDTE.CodeVariable.Children, EnvDTE.CodeElement.Children
        Get
            Return Elements()
        End Get
    End Property

    Public ReadOnly Property Language() As String Implements EnvDTE.CodeFunction.Language, EnvDTE.CodeProperty.Language, EnvDTE.CodeVariable.Language, EnvDTE.CodeElement.Language
        Get
            Return LanguageGuid()
        End Get
    End Property

    Public ReadOnly Property StartPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeFunction.StartPoint, EnvDTE.CodeProperty.StartPoint, EnvDTE.CodeVariable.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, False)
        End Get
    End Property

    Public ReadOnly Property EndPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeFunction.EndPoint, EnvDTE.CodeProperty.EndPoint, EnvDTE.CodeVariable.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, True)
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.CodeFunction.ExtenderNames, EnvDTE.CodeProperty.ExtenderNames, EnvDTE.CodeVariable.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeFunction.Extender, EnvDTE.CodeProperty.Extender, EnvDTE.CodeVariable.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.CodeFunction.ExtenderCATID, EnvDTE.CodeProperty.ExtenderCATID, EnvDTE.CodeVariable.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.CodeFunction.[Parent], EnvDTE.CodeVariable.[Parent]
        Get
            Return Owner
        End Get
    End Property

    Public ReadOnly Property FunctionKind() As EnvDTE.vsCMFunction Implements EnvDTE.CodeFunction.FunctionKind
        Get
            Dim h As Microsoft.CodeAnalysis.SyntaxNode = CodeSyntax.Header(Node)
            Select Case True
                Case TypeOf h Is Microsoft.CodeAnalysis.CSharp.Syntax.ConstructorDeclarationSyntax, TypeOf h Is Microsoft.CodeAnalysis.VisualBasic.Syntax.SubNewStatementSyntax : Return EnvDTE.vsCMFunction.vsCMFunctionConstructor
                Case TypeOf h Is Microsoft.CodeAnalysis.CSharp.Syntax.DestructorDeclarationSyntax : Return EnvDTE.vsCMFunction.vsCMFunctionDestructor
                Case TypeOf h Is Microsoft.CodeAnalysis.CSharp.Syntax.OperatorDeclarationSyntax, TypeOf h Is Microsoft.CodeAnalysis.VisualBasic.Syntax.OperatorStatementSyntax : Return EnvDTE.vsCMFunction.vsCMFunctionOperator
                Case CodeSyntax.TypeText(Node) = "Void" AndAlso TypeOf h Is Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxNode : Return EnvDTE.vsCMFunction.vsCMFunctionSub
            End Select
            Return EnvDTE.vsCMFunction.vsCMFunctionFunction
        End Get
    End Property

    Public ReadOnly Property Prototype(Optional ByVal Flags As Integer = 0) As String Implements EnvDTE.CodeFunction.Prototype, EnvDTE.CodeProperty.Prototype, EnvDTE.CodeVariable.Prototype
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Type]() As EnvDTE.CodeTypeRef Implements EnvDTE.CodeFunction.[Type], EnvDTE.CodeProperty.[Type], EnvDTE.CodeVariable.[Type]
        Get
            Return New CodeTypeRef(CodeSyntax.TypeText(Node))
        End Get
        Set(ByVal value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Parameters() As EnvDTE.CodeElements Implements EnvDTE.CodeFunction.Parameters
        Get
            Return Elements()
        End Get
    End Property

    Public Property Access() As EnvDTE.vsCMAccess Implements EnvDTE.CodeFunction.Access, EnvDTE.CodeProperty.Access, EnvDTE.CodeVariable.Access
        Get
            Return CodeSyntax.AccessOf(Node)
        End Get
        Set(ByVal value As EnvDTE.vsCMAccess)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' IsOverloaded, IsShared, MustImplement, Overloads, Attributes, CanOverride, InitExpression
    ''' and IsConstant all throw in this stub, where the IDE reads each from the member's
    ''' declaration and modifiers.
    ''' </summary>
    Public ReadOnly Property IsOverloaded() As Boolean Implements EnvDTE.CodeFunction.IsOverloaded
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property IsShared() As Boolean Implements EnvDTE.CodeFunction.IsShared, EnvDTE.CodeVariable.IsShared
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property MustImplement() As Boolean Implements EnvDTE.CodeFunction.MustImplement
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Overloads]() As EnvDTE.CodeElements Implements EnvDTE.CodeFunction.[Overloads]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Attributes() As EnvDTE.CodeElements Implements EnvDTE.CodeFunction.Attributes, EnvDTE.CodeProperty.Attributes, EnvDTE.CodeVariable.Attributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property DocComment() As String Implements EnvDTE.CodeFunction.DocComment, EnvDTE.CodeProperty.DocComment, EnvDTE.CodeVariable.DocComment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Comment() As String Implements EnvDTE.CodeFunction.Comment, EnvDTE.CodeProperty.Comment, EnvDTE.CodeVariable.Comment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property CanOverride() As Boolean Implements EnvDTE.CodeFunction.CanOverride
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' Parent read through a CodeProperty reference lands here and throws, while the same object
    ''' read as CodeFunction or CodeVariable returns its owner. The IDE's CodeProperty.Parent gives
    ''' the enclosing class.
    ''' </summary>
    Private ReadOnly Property PropertyParent() As EnvDTE.CodeClass Implements EnvDTE.CodeProperty.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' Getter and Setter throw here, while the IDE returns the property's accessors as CodeFunction
    ''' elements.
    ''' </summary>
    Public Property Getter() As EnvDTE.CodeFunction Implements EnvDTE.CodeProperty.Getter
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property Setter() As EnvDTE.CodeFunction Implements EnvDTE.CodeProperty.Setter
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.CodeFunction)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property InitExpression() As Object Implements EnvDTE.CodeVariable.InitExpression
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IsConstant() As Boolean Implements EnvDTE.CodeVariable.IsConstant
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

Public Class CodeParameter
    Inherits CodeNode
    Implements EnvDTE.CodeParameter
    Implements EnvDTE.CodeElement

    Public Sub New(ByVal model As FileCodeModel, ByVal path As Integer(), ByVal owner As Object)
        MyBase.New(model, path, owner)
    End Sub

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeParameter.GetStartPoint, EnvDTE.CodeElement.GetStartPoint
        Return Point(Part, False)
    End Function

    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeParameter.GetEndPoint, EnvDTE.CodeElement.GetEndPoint
        Return Point(Part, True)
    End Function

    Public Function AddAttribute(ByVal [Name] As String, ByVal Value As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeAttribute Implements EnvDTE.CodeParameter.AddAttribute
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeParameter.DTE, EnvDTE.CodeElement.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property Collection() As EnvDTE.CodeElements Implements EnvDTE.CodeParameter.Collection, EnvDTE.CodeElement.Collection
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Name]() As String Implements EnvDTE.CodeParameter.[Name], EnvDTE.CodeElement.[Name]
        Get
            Return CodeSyntax.NameText(Node)
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property FullName() As String Implements EnvDTE.CodeParameter.FullName, EnvDTE.CodeElement.FullName
        Get
            Return QualifiedName()
        End Get
    End Property

    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements EnvDTE.CodeParameter.ProjectItem, EnvDTE.CodeElement.ProjectItem
        Get
            Return Model.Document.ProjectItem
        End Get
    End Property

    Public ReadOnly Property Kind() As EnvDTE.vsCMElement Implements EnvDTE.CodeParameter.Kind, EnvDTE.CodeElement.Kind
        Get
            Return CodeSyntax.KindOf(Node)
        End Get
    End Property

    Public ReadOnly Property IsCodeType() As Boolean Implements EnvDTE.CodeParameter.IsCodeType, EnvDTE.CodeElement.IsCodeType
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property InfoLocation() As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeParameter.InfoLocation, EnvDTE.CodeElement.InfoLocation
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Children() As EnvDTE.CodeElements Implements EnvDTE.CodeParameter.Children, EnvDTE.CodeElement.Children
        Get
            Return Elements()
        End Get
    End Property

    Public ReadOnly Property Language() As String Implements EnvDTE.CodeParameter.Language, EnvDTE.CodeElement.Language
        Get
            Return LanguageGuid()
        End Get
    End Property

    Public ReadOnly Property StartPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeParameter.StartPoint, EnvDTE.CodeElement.StartPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, False)
        End Get
    End Property

    Public ReadOnly Property EndPoint() As EnvDTE.TextPoint Implements EnvDTE.CodeParameter.EndPoint, EnvDTE.CodeElement.EndPoint
        Get
            Return Point(EnvDTE.vsCMPart.vsCMPartWholeWithAttributes, True)
        End Get
    End Property

    Public ReadOnly Property ExtenderNames() As Object Implements EnvDTE.CodeParameter.ExtenderNames, EnvDTE.CodeElement.ExtenderNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeParameter.Extender, EnvDTE.CodeElement.Extender
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property ExtenderCATID() As String Implements EnvDTE.CodeParameter.ExtenderCATID, EnvDTE.CodeElement.ExtenderCATID
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property [Parent]() As EnvDTE.CodeElement Implements EnvDTE.CodeParameter.[Parent]
        Get
            Return Owner
        End Get
    End Property

    Public Property [Type]() As EnvDTE.CodeTypeRef Implements EnvDTE.CodeParameter.[Type]
        Get
            Return New CodeTypeRef(CodeSyntax.TypeText(Node))
        End Get
        Set(ByVal value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property Attributes() As EnvDTE.CodeElements Implements EnvDTE.CodeParameter.Attributes
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property DocComment() As String Implements EnvDTE.CodeParameter.DocComment
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As String)
            Throw New NotImplementedException()
        End Set
    End Property

End Class

Public Class CodeTypeRef
    Implements EnvDTE.CodeTypeRef

    Private ReadOnly text As String

    Public Sub New(ByVal text As String)
        Me.text = text
    End Sub

    Public Function CreateArrayType(Optional ByVal Rank As Integer = 1) As EnvDTE.CodeTypeRef Implements EnvDTE.CodeTypeRef.CreateArrayType
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE() As EnvDTE.DTE Implements EnvDTE.CodeTypeRef.DTE
        Get
            Return Ide.Dte
        End Get
    End Property

    Public ReadOnly Property [Parent]() As Object Implements EnvDTE.CodeTypeRef.[Parent]
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TypeKind() As EnvDTE.vsCMTypeRef Implements EnvDTE.CodeTypeRef.TypeKind
        Get
            ' Unlike the IDE, which works from the resolved type, this maps only the text. It
            ' lowercases the text and removes "system." wherever it appears, then matches the rest
            ' against the names listed, so "System.Int32" becomes "int32" and gives Int.
            Select Case text.ToLowerInvariant().Replace("system.", "")
                Case "string" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefString
                Case "int", "integer", "int32" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefInt
                Case "short", "int16" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefShort
                Case "long", "int64" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefLong
                Case "byte" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefByte
                Case "char" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefChar
                Case "bool", "boolean" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefBool
                Case "float", "single" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefFloat
                Case "double" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefDouble
                Case "decimal" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefDecimal
                Case "object" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefObject
                Case "void" : Return EnvDTE.vsCMTypeRef.vsCMTypeRefVoid
            End Select
            ' Any other text ending in "]" or ")" counts as an array, so the VB generic "List(Of
            ' String)" is reported as Array here, while the IDE reports a generic class as
            ' CodeType. "List<string>" ends in ">" and stays CodeType.
            Return If(text.EndsWith("]") OrElse text.EndsWith(")"), EnvDTE.vsCMTypeRef.vsCMTypeRefArray, EnvDTE.vsCMTypeRef.vsCMTypeRefCodeType)
        End Get
    End Property

    ''' <summary>
    ''' CodeType, ElementType, Rank and CreateArrayType throw here, so neither the referenced type
    ''' nor an array's element type and rank can be read, whereas the IDE supplies them.
    ''' </summary>
    Public Property CodeType() As EnvDTE.CodeType Implements EnvDTE.CodeTypeRef.CodeType
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.CodeType)
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property ElementType() As EnvDTE.CodeTypeRef Implements EnvDTE.CodeTypeRef.ElementType
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As EnvDTE.CodeTypeRef)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property AsString() As String Implements EnvDTE.CodeTypeRef.AsString
        Get
            Return text
        End Get
    End Property

    ''' <summary>
    ''' AsFullName returns the same text as AsString, unqualified if the source is, where the IDE
    ''' gives the fully qualified type name.
    ''' </summary>
    Public ReadOnly Property AsFullName() As String Implements EnvDTE.CodeTypeRef.AsFullName
        Get
            Return text
        End Get
    End Property

    Public Property Rank() As Integer Implements EnvDTE.CodeTypeRef.Rank
        Get
            Throw New NotImplementedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

End Class
