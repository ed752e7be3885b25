' Stand-in for Visual Studio .NET 2003's VC++ project engine (Microsoft.VisualStudio.VCProjectEngine).
' It loads a real .vcproj file (the XML that Visual Studio .NET 2003 writes) and gives the members
' that this integration calls, computed from that file.
Namespace Microsoft.VisualStudio.VCProjectEngine

    ' The enumerations keep Visual Studio's numbering, since the .vcproj stores these numbers.
    Public Enum pchOption
        ''' <summary>
        ''' Reads a .vcproj once into a tree of the project, its filters and its files, while
        ''' configurations and tools read their XML attributes anew on each property access. Every
        ''' collection property builds a new VCCollection on each call. A file's compiler settings
        ''' are looked up first in its own FileConfiguration element for that configuration, then in
        ''' the configuration's Tool element. A value set in neither comes back as an empty string,
        ''' zero or False, except RuntimeLibrary.
        ''' </summary>
        pchNone = 0
        pchCreateUsingSpecific = 1
        pchUseUsingSpecific = 3
    End Enum

    Public Enum runtimeLibraryOption
        rtMultiThreaded = 0
        rtMultiThreadedDebug = 1
        rtMultiThreadedDLL = 2
        rtMultiThreadedDebugDLL = 3
        rtSingleThreaded = 4
        rtSingleThreadedDebug = 5
    End Enum

    Public Enum compileAsOptions
        compileAsDefault = 0
        compileAsC = 1
        compileAsCPlusPlus = 2
    End Enum

    Public Enum basicRuntimeCheckOption
        runtimeBasicCheckNone = 0
    End Enum

    Public Enum compileAsManagedOptions
        managedAssembly = 1
    End Enum

    Public Enum charSet
        charSetUnicode = 1
        charSetMBCS = 2
    End Enum

    Public Enum useOfMfc
        useMfcDynamic = 2
    End Enum

    Public Enum useOfATL
        useATLStatic = 1
        useATLDynamic = 2
    End Enum

    Public Interface IVCCollection
        Inherits IEnumerable
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal index As Object) As Object
    End Interface

    ' A collection looked up by 1-based index or, case aside, by the items' Name (a configuration
    ' also by its name without the platform).
    Friend Class VCCollection
        Implements IVCCollection

        Private ReadOnly list As IList

        Public Sub New(ByVal items As IList)
            list = items
        End Sub

        Public ReadOnly Property Count() As Integer Implements IVCCollection.Count
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As Object Implements IVCCollection.Item
            Get
                If TypeOf index Is Integer Then Return list(CInt(index) - 1)
                For Each o As Object In list
                    If String.Equals(o.Name, CStr(index), StringComparison.OrdinalIgnoreCase) OrElse _
                        String.Equals(o.Name.Split("|"c)(0), CStr(index), StringComparison.OrdinalIgnoreCase) Then Return o
                Next
                Return Nothing
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class VCProjectEngineObject
        ' Gives Nothing when the file is not there.
        Public Function LoadProject(ByVal projectFile As String) As Object
            If Not File.Exists(projectFile) Then Return Nothing
            Dim doc As New XmlDocument()
            doc.Load(projectFile)
            Return New VCProject(Path.GetFullPath(projectFile), doc.DocumentElement)
        End Function
    End Class

    ' What projects, filters and files have in common.
    Public MustInherit Class VCProjectItem
        Protected ReadOnly element As XmlElement
        Protected childItems As New ArrayList()

        Protected Sub New(ByVal element As XmlElement)
            Me.element = element
        End Sub

        Public MustOverride ReadOnly Property Kind() As String

        Public Overridable ReadOnly Property Name() As String
            Get
                Return element.GetAttribute("Name")
            End Get
        End Property

        Public ReadOnly Property ItemName() As String
            Get
                Return Name
            End Get
        End Property

        Public Overridable ReadOnly Property CanonicalName() As String
            Get
                Return Name
            End Get
        End Property

        ' The direct files and filters, in the file's order.
        Public ReadOnly Property Items() As IVCCollection
            Get
                Return New VCCollection(childItems)
            End Get
        End Property

        Public ReadOnly Property Filters() As IVCCollection
            Get
                Return New VCCollection(childItems.ToArray().Where(Function(i) TypeOf i Is VCFilter).ToList())
            End Get
        End Property

        Public Overridable ReadOnly Property Files() As IVCCollection
            Get
                Return New VCCollection(childItems.ToArray().Where(Function(i) TypeOf i Is VCFile).ToList())
            End Get
        End Property

        ' Reads the File and Filter children of a Files or Filter element.
        Protected Sub LoadChildren(ByVal container As XmlElement, ByVal project As VCProject, ByVal canonical As String)
            If container Is Nothing Then Return
            For Each child As XmlNode In container.ChildNodes
                If child.Name = "Filter" Then
                    childItems.Add(New VCFilter(CType(child, XmlElement), project, canonical))
                ElseIf child.Name = "File" Then
                    childItems.Add(New VCFile(CType(child, XmlElement), project))
                End If
            Next
        End Sub
    End Class

    Public Class VCProject
        Inherits VCProjectItem

        Private ReadOnly fileName As String
        Private ReadOnly configs As New ArrayList()
        Private ReadOnly platformList As New ArrayList()

        Friend Sub New(ByVal fileName As String, ByVal root As XmlElement)
            MyBase.New(root)
            Me.fileName = fileName
            For Each p As XmlElement In root.SelectNodes("Platforms/Platform")
                platformList.Add(New VCPlatform(p.GetAttribute("Name")))
            Next
            For Each c As XmlElement In root.SelectNodes("Configurations/Configuration")
                configs.Add(New VCConfiguration(c, Me))
            Next
            LoadChildren(CType(root.SelectSingleNode("Files"), XmlElement), Me, "")
        End Sub

        Public Overrides ReadOnly Property Kind() As String
            Get
                Return "VCProject"
            End Get
        End Property

        Public ReadOnly Property ProjectFile() As String
            Get
                Return fileName
            End Get
        End Property

        ' With its trailing separator, as Visual Studio gives it.
        Public ReadOnly Property ProjectDirectory() As String
            Get
                Return Path.GetDirectoryName(fileName) & Path.DirectorySeparatorChar
            End Get
        End Property

        Public ReadOnly Property Configurations() As IVCCollection
            Get
                Return New VCCollection(configs)
            End Get
        End Property

        Public ReadOnly Property Platforms() As IVCCollection
            Get
                Return New VCCollection(platformList)
            End Get
        End Property

        ' All the project's files, those in filters included.
        Public Overrides ReadOnly Property Files() As IVCCollection
            Get
                Dim all As New ArrayList()
                AddFiles(Me, all)
                Return New VCCollection(all)
            End Get
        End Property

        Private Shared Sub AddFiles(ByVal item As VCProjectItem, ByVal all As ArrayList)
            For Each i As Object In item.Items
                If TypeOf i Is VCFile Then all.Add(i) Else AddFiles(CType(i, VCProjectItem), all)
            Next
        End Sub
    End Class

    Public Class VCFilter
        Inherits VCProjectItem

        Private ReadOnly canonical As String

        Friend Sub New(ByVal element As XmlElement, ByVal project As VCProject, ByVal parentCanonical As String)
            MyBase.New(element)
            canonical = If(parentCanonical = "", "", parentCanonical & "\") & Name
            LoadChildren(element, project, canonical)
        End Sub

        Public Overrides ReadOnly Property Kind() As String
            Get
                Return "VCFilter"
            End Get
        End Property

        ' Nested filters as "Outer\Inner".
        Public Overrides ReadOnly Property CanonicalName() As String
            Get
                Return canonical
            End Get
        End Property
    End Class

    Public Class VCFile
        Inherits VCProjectItem

        Private ReadOnly project As VCProject

        Friend Sub New(ByVal element As XmlElement, ByVal project As VCProject)
            MyBase.New(element)
            Me.project = project
        End Sub

        Public Overrides ReadOnly Property Kind() As String
            Get
                Return "VCFile"
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return Path.GetFileName(FullPath)
            End Get
        End Property

        ' With its dot, such as ".cpp".
        Public ReadOnly Property Extension() As String
            Get
                Return Path.GetExtension(FullPath)
            End Get
        End Property

        ' The RelativePath resolved against the project folder.
        Public ReadOnly Property FullPath() As String
            Get
                Dim relative As String = element.GetAttribute("RelativePath").Replace("\"c, Path.DirectorySeparatorChar)
                Return Path.GetFullPath(Path.Combine(project.ProjectDirectory, relative))
            End Get
        End Property

        ' One per configuration of the project; a configuration the file does not name gets the
        ' configuration's own tool settings.
        Public ReadOnly Property FileConfigurations() As IVCCollection
            Get
                Dim list As New ArrayList()
                For Each c As VCConfiguration In project.Configurations
                    Dim own As XmlElement = Nothing
                    For Each fc As XmlElement In element.SelectNodes("FileConfiguration")
                        If fc.GetAttribute("Name") = c.Name Then own = CType(fc.SelectSingleNode("Tool[@Name='VCCLCompilerTool']"), XmlElement)
                    Next
                    list.Add(New VCFileConfiguration(c.Name, New VCCLCompilerTool(own, c.ToolElement("VCCLCompilerTool"))))
                Next
                Return New VCCollection(list)
            End Get
        End Property
    End Class

    Public Class VCFileConfiguration
        Private ReadOnly configName As String
        Private ReadOnly fileTool As Object

        Friend Sub New(ByVal name As String, ByVal tool As Object)
            configName = name
            fileTool = tool
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return configName
            End Get
        End Property

        Public ReadOnly Property Tool() As Object
            Get
                Return fileTool
            End Get
        End Property
    End Class

    Public Class VCPlatform
        Private ReadOnly platformName As String

        Friend Sub New(ByVal name As String)
            platformName = name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return platformName
            End Get
        End Property

        ' Visual Studio's own "VC++ Directories" setting, not stored in the project: its default
        ' for Win32 in Visual Studio .NET 2003.
        Public ReadOnly Property IncludeDirectories() As String
            Get
                ' The same fixed string comes back for every platform and never reflects what the
                ' user set in Visual Studio's options.
                Return "$(VCInstallDir)include;$(VCInstallDir)atlmfc\include;$(VCInstallDir)PlatformSDK\include\prerelease;$(VCInstallDir)PlatformSDK\include;$(FrameworkSDKDir)include"
            End Get
        End Property
    End Class

    Public Class VCConfiguration
        Private ReadOnly element As XmlElement
        Private ReadOnly project As VCProject

        Friend Sub New(ByVal element As XmlElement, ByVal project As VCProject)
            Me.element = element
            Me.project = project
        End Sub

        ' Such as "Debug|Win32".
        Public ReadOnly Property Name() As String
            Get
                Return element.GetAttribute("Name")
            End Get
        End Property

        Public ReadOnly Property ConfigurationName() As String
            Get
                Return Name.Split("|"c)(0)
            End Get
        End Property

        Public ReadOnly Property Platform() As VCPlatform
            Get
                Return CType(project.Platforms(Name.Split("|"c)(1)), VCPlatform)
            End Get
        End Property

        Public ReadOnly Property OutputDirectory() As String
            Get
                Return element.GetAttribute("OutputDirectory")
            End Get
        End Property

        Public ReadOnly Property CharacterSet() As charSet
            Get
                Return CType(Val(element.GetAttribute("CharacterSet")), charSet)
            End Get
        End Property

        Public ReadOnly Property useOfMfc() As useOfMfc
            Get
                Return CType(Val(element.GetAttribute("UseOfMFC")), useOfMfc)
            End Get
        End Property

        Public ReadOnly Property useOfATL() As useOfATL
            Get
                Return CType(Val(element.GetAttribute("UseOfATL")), useOfATL)
            End Get
        End Property

        Public ReadOnly Property ATLMinimizesCRunTimeLibraryUsage() As Boolean
            Get
                Return element.GetAttribute("ATLMinimizesCRunTimeLibraryUsage").ToUpper() = "TRUE"
            End Get
        End Property

        ' Every configuration has every tool, whether or not the file stores its settings.
        Public ReadOnly Property Tools() As IVCCollection
            Get
                ' Only the compiler and MIDL tools are here; in Visual Studio the collection also
                ' holds the linker, librarian, resource compiler and the configuration's other
                ' tools.
                Return New VCCollection(New Object() {New VCCLCompilerTool(ToolElement("VCCLCompilerTool")), New VCMidlTool(ToolElement("VCMIDLTool"))})
            End Get
        End Property

        Friend Function ToolElement(ByVal toolName As String) As XmlElement
            Return CType(element.SelectSingleNode("Tool[@Name='" & toolName & "']"), XmlElement)
        End Function

        ' Expands the project macros.
        Public Function Evaluate(ByVal text As String) As String
            ' Only the six macros below are expanded, so others such as $(VCInstallDir) from
            ' IncludeDirectories or $(SolutionDir) stay as written, while Visual Studio's Evaluate
            ' expands those too.
            If text Is Nothing Then Return Nothing
            text = text.Replace("$(ConfigurationName)", ConfigurationName)
            text = text.Replace("$(PlatformName)", Platform.Name)
            text = text.Replace("$(ProjectName)", project.Name)
            text = text.Replace("$(ProjectDir)", project.ProjectDirectory)
            If text.Contains("$(OutDir)") Then text = text.Replace("$(OutDir)", Evaluate(OutputDirectory))
            If text.Contains("$(IntDir)") Then text = text.Replace("$(IntDir)", Evaluate(element.GetAttribute("IntermediateDirectory")))
            Return text
        End Function
    End Class

    ' A tool's settings are the attributes of its Tool element; a file's tool falls back on its
    ' configuration's for what it does not set.
    Public MustInherit Class VCTool
        Private ReadOnly elements() As XmlElement

        Friend Sub New(ByVal ParamArray elements() As XmlElement)
            Me.elements = elements
        End Sub

        Public MustOverride ReadOnly Property Name() As String

        Protected Function Setting(ByVal attribute As String) As String
            For Each e As XmlElement In elements
                If e IsNot Nothing AndAlso e.HasAttribute(attribute) Then Return e.GetAttribute(attribute)
            Next
            Return ""
        End Function

        Protected Function Flag(ByVal attribute As String) As Boolean
            Return Setting(attribute).ToUpper() = "TRUE"
        End Function
    End Class

    Public Class VCMidlTool
        Inherits VCTool

        Friend Sub New(ByVal ParamArray elements() As XmlElement)
            MyBase.New(elements)
        End Sub

        Public Overrides ReadOnly Property Name() As String
            Get
                Return "VCMidlTool"
            End Get
        End Property

        Public ReadOnly Property AdditionalOptions() As String
            Get
                Return Setting("AdditionalOptions")
            End Get
        End Property
    End Class

    Public Class VCCLCompilerTool
        Inherits VCTool

        Friend Sub New(ByVal ParamArray elements() As XmlElement)
            MyBase.New(elements)
        End Sub

        Public Overrides ReadOnly Property Name() As String
            Get
                Return "VCCLCompilerTool"
            End Get
        End Property

        Public ReadOnly Property AdditionalOptions() As String
            Get
                Return Setting("AdditionalOptions")
            End Get
        End Property

        Public ReadOnly Property AdditionalIncludeDirectories() As String
            Get
                Return Setting("AdditionalIncludeDirectories")
            End Get
        End Property

        Public ReadOnly Property PreprocessorDefinitions() As String
            Get
                Return Setting("PreprocessorDefinitions")
            End Get
        End Property

        Public ReadOnly Property PrecompiledHeaderThrough() As String
            Get
                Return Setting("PrecompiledHeaderThrough")
            End Get
        End Property

        Public ReadOnly Property UsePrecompiledHeader() As pchOption
            Get
                Return CType(Val(Setting("UsePrecompiledHeader")), pchOption)
            End Get
        End Property

        Public ReadOnly Property RuntimeLibrary() As runtimeLibraryOption
            Get
                ' Visual Studio .NET 2003's default is the single-threaded library.
                If Setting("RuntimeLibrary") = "" Then Return runtimeLibraryOption.rtSingleThreaded
                Return CType(Val(Setting("RuntimeLibrary")), runtimeLibraryOption)
            End Get
        End Property

        Public ReadOnly Property CompileAs() As compileAsOptions
            Get
                Return CType(Val(Setting("CompileAs")), compileAsOptions)
            End Get
        End Property

        Public ReadOnly Property CompileAsManaged() As compileAsManagedOptions
            Get
                Return CType(Val(Setting("CompileAsManaged")), compileAsManagedOptions)
            End Get
        End Property

        Public ReadOnly Property BasicRuntimeChecks() As basicRuntimeCheckOption
            Get
                Return CType(Val(Setting("BasicRuntimeChecks")), basicRuntimeCheckOption)
            End Get
        End Property

        Public ReadOnly Property DefaultCharIsUnsigned() As Boolean
            Get
                Return Flag("DefaultCharIsUnsigned")
            End Get
        End Property

        Public ReadOnly Property RuntimeTypeInfo() As Boolean
            Get
                Return Flag("RuntimeTypeInfo")
            End Get
        End Property

        Public ReadOnly Property SmallerTypeCheck() As Boolean
            Get
                Return Flag("SmallerTypeCheck")
            End Get
        End Property

        Public ReadOnly Property TreatWChar_tAsBuiltInType() As Boolean
            Get
                Return Flag("TreatWChar_tAsBuiltInType")
            End Get
        End Property

        Public ReadOnly Property Detect64BitPortabilityProblems() As Boolean
            Get
                Return Flag("Detect64BitPortabilityProblems")
            End Get
        End Property
    End Class

End Namespace
