Imports happydoc.MdlProject
Imports happydoc.MdlString
Imports happydoc.ExcelParts
Imports System.Reflection

''' <summary>
''' Builds a catalogue of the classes in a compiled assembly and answers lookups on it.
''' LoadAssemblyMain fills gClassList through reflection and hangs nested classes under their
''' parents. The search, entry and sort helpers below then walk that tree by full name, short name,
''' method name or parameter types. The Set* routines copy comment text into entries that already
''' exist, so they only take effect after a load.
''' </summary>
Module MdlAsm

    ''' <summary>
    ''' Holds only top-level classes of the user namespace. Nested classes live in each entry's
    ''' subClassList, so every lookup that must find them recurses, as getClassInfo and
    ''' insertSubClassSub do.
    ''' </summary>
    Public gClassList As New List(Of ClsClassInfo)    'クラス情報リスト
    ''' <summary>
    ''' Set once per load, either from the caller or by DecideRootNameSpace. It is later used to
    ''' filter types, to stop the upward search in GetRelativeClassInfo and to strip the root prefix
    ''' from names.
    ''' </summary>
    Public gNamespace As String = String.Empty        'ユーザーネームスペース
    'アセンブリファイルのロード----------------------------------------------------------------
    Public Function LoadAssemblyMain(ByVal filename As String, ByVal [namespace] As String, ByVal doSort As Boolean) As Boolean
        ' One Try covers everything from LoadFrom to the nested-class pass. A bad file path, an
        ' image that is not an assembly, or a type that GetTypes cannot load (it then throws
        ' ReflectionTypeLoadException) all end in the same Catch.
        Try

            ' Both globals are reset first, so a repeated or failed load never mixes with an
            ' earlier one.
            gClassList.Clear()    'クラス情報リスト
            gNamespace = String.Empty    'ユーザーネームスペース

            '初期化
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(filename)
            ' GetTypes returns every type the assembly defines, including non-public and nested
            ' types, in no promised order. That is why nested types are collected separately and
            ' attached only after the loop.
            Dim typeClassList() As System.Type = asm.GetTypes()
            Dim asmClassList As List(Of ClsClassInfo) = New List(Of ClsClassInfo)
            Dim ntype As System.Type
            Dim aClassInfo As ClsClassInfo
            Dim ctlArray() As System.Reflection.ConstructorInfo
            Dim FieldArray() As System.Reflection.FieldInfo
            Dim isSubClass As Boolean
            Dim imtd As Integer
            Dim mtdattr As MethodAttributes
            Dim mtdArray() As MethodInfo
            Dim InfArray() As PropertyInfo
            Dim aPropInfo As ClsFieldInfo
            Dim iprop As Integer
            Dim aFieldInfo As ClsFieldInfo
            Dim pinfo As ParameterInfo()
            Dim ipinfo As Integer
            Dim aParam As ClsFieldInfo
            Dim iarg As Integer
            Dim aMethodInfo As ClsMethodInfo
            Dim jmtd As Integer
            '変数リスト作成
            'ルートネームスペースの設定


            If [namespace] = String.Empty Then
                ' With no namespace given, the root is guessed from the namespaces of all types,
                ' not only the user's. Types whose namespace is shorter than the application's
                ' would therefore pull the guess upward.
                DecideRootNameSpace(typeClassList)
            Else
                gNamespace = [namespace]
            End If

            For Each ntype In typeClassList
                ' Types with no namespace are never catalogued, whatever gNamespace holds.
                If ntype.Namespace IsNot Nothing Then
                    'アプリのネームスペースか？
                    If checkUserNamespace(gNamespace, ntype.Namespace) Then

                        '-----------------------------------------------------------------------------
                        'クラス情報の作成
                        '-----------------------------------------------------------------------------
                        isSubClass = False
                        ' Reflection joins nested class names with '+', as in "App.Outer+Inner".
                        ' Such a class is kept aside and attached to its parent later, and its
                        ' fullName becomes "App.Outer.Inner".
                        If ntype.FullName.IndexOf("+") >= 0 Then
                            isSubClass = True
                        End If
                        aClassInfo = New ClsClassInfo
                        'ネームスペースなしのクラス名
                        aClassInfo.name = ntype.Name
                        'フルクラス名
                        aClassInfo.fullName = ntype.FullName.Replace("+", ".")
                        '親クラス名
                        If ntype.BaseType IsNot Nothing Then
                            ' BaseType is Nothing for interfaces and for System.Object itself, so
                            ' baseType is empty for those.
                            aClassInfo.baseType = ntype.BaseType.ToString.Replace("+", ".")
                        Else
                            aClassInfo.baseType = String.Empty
                        End If

                        'クラス属性情報
                        aClassInfo.attributes = ntype.Attributes
                        'フィールドリストの作成
                        aClassInfo.fieldList = New List(Of ClsFieldInfo)
                        '-------------------------------------------------------------------------------
                        'メソッドリストの作成
                        '-------------------------------------------------------------------------------
                        mtdArray = ntype.GetMethods(BindingFlags.DeclaredOnly Or
                                       BindingFlags.Instance Or
                                       BindingFlags.Static Or
                                       BindingFlags.Public Or
                                       BindingFlags.NonPublic)

                        'フィールド情報の抽出
                        FieldArray = ntype.GetFields(BindingFlags.DeclaredOnly Or
                                                             BindingFlags.Instance Or
                                                             BindingFlags.Static Or
                                                             BindingFlags.Public Or
                                                             BindingFlags.NonPublic)

                        For ifld As Integer = 0 To FieldArray.Length - 1
                            aFieldInfo = New ClsFieldInfo
                            ' 'C' marks a member of the class; parameters below are marked 'A'.
                            aFieldInfo.type = "C"c
                            aFieldInfo.classname = aClassInfo.fullName
                            aFieldInfo.name = FieldArray(ifld).Name
                            aFieldInfo.attributes = FieldArray(ifld).Attributes
                            ' Fields and properties are never ByRef. Only parameters, below, can
                            ' set isRef.
                            aFieldInfo.isRef = False
                            aFieldInfo.fieldType = FieldArray(ifld).FieldType.ToString.Replace("+", ".")
                            aFieldInfo.calledClassList = New List(Of ClsClassInfo)
                            aFieldInfo.calledMethodIndexList = New List(Of Integer)
                            aFieldInfo.remarks = String.Empty
                            aFieldInfo.summary = String.Empty
                            aClassInfo.fieldList.Add(aFieldInfo)

                        Next
                        'プロパティの追加
                        InfArray = ntype.GetProperties(BindingFlags.Instance Or
                                          BindingFlags.Static Or
                                          BindingFlags.Public Or
                                          BindingFlags.NonPublic)

                        For iprop = 0 To InfArray.Length - 1
                            ' GetProperties without DeclaredOnly also returns properties from base
                            ' classes. Only properties whose declaring type has the same full name,
                            ' with '+' turned into '.' for nested classes, are kept.
                            If InfArray(iprop).DeclaringType.FullName.Replace("+", ".") = aClassInfo.fullName Then
                                aPropInfo = New ClsFieldInfo
                                aPropInfo.type = "C"c
                                aPropInfo.classname = aClassInfo.fullName
                                aPropInfo.name = InfArray(iprop).Name
                                ' A property is catalogued as a field and always given Public
                                ' access, whatever its accessors are.
                                aPropInfo.attributes = FieldAttributes.Public
                                aPropInfo.isRef = False
                                aPropInfo.fieldType = InfArray(iprop).PropertyType.ToString.Replace("+", ".")
                                aPropInfo.calledClassList = New List(Of ClsClassInfo)
                                aPropInfo.calledMethodIndexList = New List(Of Integer)
                                aPropInfo.remarks = String.Empty
                                aPropInfo.summary = String.Empty
                                aClassInfo.fieldList.Add(aPropInfo)
                            End If
                        Next
                        ' Sorting is by name only, trimmed and compared in upper case. Without
                        ' doSort the order is the one reflection returned: fields first, then
                        ' properties.
                        If doSort Then aClassInfo.fieldList.Sort(AddressOf SortFieldByName)    'フィールドリストをソート

                        ' Constructors are added before ordinary methods. Without doSort they stay
                        ' at the front of methodList, and methodno keeps that order.
                        aClassInfo.methodList = New List(Of ClsMethodInfo)
                        'コンストラクタの登録
                        ctlArray = ntype.GetConstructors(BindingFlags.Instance Or
                                                    BindingFlags.Static Or
                                                    BindingFlags.Public Or
                                                    BindingFlags.NonPublic)
                        For imtd = 0 To ctlArray.Length - 1

                            aMethodInfo = New ClsMethodInfo
                            aMethodInfo.classname = aClassInfo.fullName
                            aMethodInfo.attributes = ctlArray(imtd).Attributes
                            ' Constructor names come back as ".ctor" or ".cctor", which is what
                            ' the "New" lookups convert to.
                            aMethodInfo.name = ctlArray(imtd).Name
                            ' panicFlag is set later by GetIndexOfMethodNameByArgsNum when a name
                            ' and argument count fit more than one method.
                            aMethodInfo.panicFlag = False
                            aMethodInfo.fieldlist = New List(Of ClsFieldInfo)
                            aMethodInfo.callClassList = New List(Of ClsClassInfo)
                            aMethodInfo.callmethodlist = New List(Of ClsMethodInfo)
                            aMethodInfo.calledmethodlist = New List(Of ClsMethodInfo)
                            aMethodInfo.calledclasslist = New List(Of ClsClassInfo)
                            ' -1 marks that no source position has been assigned yet. srcList
                            ' starts empty for the same reason.
                            aMethodInfo.srcStart = -1
                            aMethodInfo.srcList = New List(Of String)
                            aMethodInfo.callfieldlist = New List(Of ClsFieldInfo)
                            '引数リストの抽出
                            pinfo = ctlArray(imtd).GetParameters
                            aMethodInfo.paramList = New List(Of ClsFieldInfo)
                            ' Constructors have no return type, so System.Void is recorded for
                            ' them.
                            aMethodInfo.returnType = System.Type.GetType("System.Void")
                            aMethodInfo.returnSummary = String.Empty
                            aMethodInfo.summary = String.Empty
                            aMethodInfo.remarks = String.Empty

                            For iarg = 0 To pinfo.Length - 1
                                aParam = New ClsFieldInfo
                                aParam.name = pinfo(iarg).Name
                                aParam.type = "A"c
                                ' A ByRef parameter type prints with a trailing '&', as in
                                ' "System.Int32&". The '&' is cut off and isRef is set.
                                If Right(pinfo(iarg).ParameterType.ToString, 1) = "&" Then
                                    aParam.isRef = True
                                    aParam.fieldType = Left(pinfo(iarg).ParameterType.ToString, pinfo(iarg).ParameterType.ToString.Length - 1).Replace("+", ".")
                                Else
                                    aParam.isRef = False
                                    aParam.fieldType = pinfo(iarg).ParameterType.ToString.Replace("+", ".")
                                End If
                                aParam.classname = aClassInfo.fullName
                                aParam.calledClassList = New List(Of ClsClassInfo)
                                aParam.calledMethodIndexList = New List(Of Integer)
                                aParam.summary = String.Empty
                                aParam.remarks = String.Empty
                                aMethodInfo.paramList.Add(aParam)
                            Next
                            aClassInfo.methodList.Add(aMethodInfo)

                        Next
                        'メソッド情報の追加
                        For jmtd = 0 To mtdArray.Length - 1
                            '  属性チェック（特殊名のメソッドは除外）
                            mtdattr = mtdArray(jmtd).Attributes
                            ' SpecialName excludes property accessors, event add/remove methods
                            ' and operators. Constructors were listed separately above.
                            If (mtdattr And MethodAttributes.SpecialName) <> MethodAttributes.SpecialName Then
                                aMethodInfo = New ClsMethodInfo
                                pinfo = mtdArray(jmtd).GetParameters()
                                aMethodInfo.attributes = mtdattr
                                aMethodInfo.classname = aClassInfo.fullName
                                aMethodInfo.name = mtdArray(jmtd).Name
                                aMethodInfo.panicFlag = False
                                aMethodInfo.fieldlist = New List(Of ClsFieldInfo)
                                aMethodInfo.callClassList = New List(Of ClsClassInfo)
                                aMethodInfo.callmethodlist = New List(Of ClsMethodInfo)
                                aMethodInfo.calledmethodlist = New List(Of ClsMethodInfo)
                                aMethodInfo.calledclasslist = New List(Of ClsClassInfo)
                                aMethodInfo.srcStart = -1
                                aMethodInfo.srcList = New List(Of String)
                                aMethodInfo.callfieldlist = New List(Of ClsFieldInfo)
                                '引数リストの抽出
                                aMethodInfo.paramList = New List(Of ClsFieldInfo)
                                aMethodInfo.returnType = mtdArray(jmtd).ReturnType
                                aMethodInfo.returnSummary = String.Empty
                                aMethodInfo.summary = String.Empty
                                aMethodInfo.remarks = String.Empty

                                For ipinfo = 0 To pinfo.Length - 1
                                    aParam = New ClsFieldInfo
                                    aParam.type = "A"c
                                    aParam.name = pinfo(ipinfo).Name
                                    ' Same ByRef handling as for constructor parameters. The
                                    ' stored fieldType never ends in '&', which is what lets
                                    ' setMethodInfo compare it with a type whose '@' marker it has
                                    ' removed.
                                    If Right(pinfo(ipinfo).ParameterType.ToString, 1) = "&" Then
                                        aParam.isRef = True
                                        aParam.fieldType = Left(pinfo(ipinfo).ParameterType.ToString, pinfo(ipinfo).ParameterType.ToString.Length - 1).Replace("+", ".")
                                    Else
                                        aParam.isRef = False
                                        aParam.fieldType = pinfo(ipinfo).ParameterType.ToString.Replace("+", ".")
                                    End If
                                    aParam.classname = aClassInfo.fullName
                                    aParam.calledClassList = New List(Of ClsClassInfo)
                                    aParam.calledMethodIndexList = New List(Of Integer)
                                    aParam.summary = String.Empty
                                    aParam.remarks = String.Empty
                                    aMethodInfo.paramList.Add(aParam)
                                Next
                                'Main の登録
                                If aMethodInfo.name.ToUpper = "MAIN" And aMethodInfo.paramList.Count = 0 Then
                                    MdlProject.gstartup = aClassInfo.fullName
                                End If
                                aClassInfo.methodList.Add(aMethodInfo)
                            End If

                        Next
                        'メソッドリストをソート
                        If doSort Then aClassInfo.methodList.Sort(AddressOf SortMethodByName)

                        'メソッドにmethodnoを追加する

                        Dim imethod As Integer
                        Dim aMethod As ClsMethodInfo
                        ' methodno is the position after the optional sort, and GetIndexOfMethodNo
                        ' identifies a method by class name plus methodno. Numbering must follow
                        ' the sort, and the list must not be reordered afterwards.
                        For imethod = 0 To aClassInfo.methodList.Count - 1
                            aMethod = aClassInfo.methodList(imethod)
                            aMethod.methodno = imethod
                            ' The short name is computed from the final, sorted list, so it must
                            ' come after the sort as well.
                            aMethod.shortName = MdlExcel.getShortMethodName(aClassInfo.methodList, imethod)
                            aClassInfo.methodList(imethod) = aMethod
                        Next
                        'その他の初期化
                        aClassInfo.subClassList = New List(Of ClsClassInfo)
                        aClassInfo.callClassList = New List(Of ClsClassInfo)
                        aClassInfo.calledClassList = New List(Of ClsClassInfo)
                        aClassInfo.callFieldList = New List(Of ClsFieldInfo)
                        aClassInfo.callMethodList = New List(Of ClsMethodInfo)
                        aClassInfo.eventList = New List(Of ClsEventInfo)
                        aClassInfo.remarks = String.Empty
                        aClassInfo.summary = String.Empty
                        aClassInfo.sourceFile = String.Empty
                        ' A nested class goes to the side list and is never added to gClassList
                        ' directly. InsertSubClassList places it under its parent after the loop.
                        If isSubClass Then
                            asmClassList.Add(aClassInfo)
                        Else
                            gClassList.Add(aClassInfo)
                        End If
                    End If
                End If
            Next
            ' Nested classes are attached only after every top-level class is in gClassList.
            ' GetTypes does not promise that a parent comes before its nested types.
            InsertSubClassList(gClassList, asmClassList, doSort)

        Catch ex As Exception
            ' On any exception, two lines go to the message list and False is returned. gClassList
            ' may then hold only part of the assembly.
            gMessagelist.Add("アセンブリファイルの解析で例外が発生しました。")    'メッセージに追加
            gMessagelist.Add(ex.Message.ToString)
            ' The caller can use this style to show the collected messages as an error. The two
            ' messages describe the exception only.
            gmessageStyle = MsgBoxStyle.Critical
            Return (False)
        End Try
        ' True is returned even when some nested classes found no parent. Those cases only add a
        ' message to gMessagelist.
        Return (True)

    End Function
    'ルートネームスペースの判定----------------------------------------------------------
    Sub DecideRootNameSpace(ByVal types() As System.Type)
        ' Picks the shortest namespaces among all types and derives the root from them. Example:
        ' "App", "App.Forms" and "App.Data" give maximum length 1 and namelist entries ["App"],
        ' one per type in "App", so the common part is "App".
        Dim [ctype] As System.Type
        Dim narray() As String
        ' Starting from Integer.MaxValue makes the first namespace seen always begin the candidate
        ' list.
        Dim maxarrayNum As Integer = Integer.MaxValue
        Dim namelist As New List(Of String())
        For Each [ctype] In types
            If [ctype].Namespace IsNot Nothing Then
                narray = [ctype].Namespace.Split("."c)
                ' A shorter namespace restarts the candidate list. Equal lengths are collected,
                ' duplicates included.
                If narray.Length < maxarrayNum Then
                    maxarrayNum = narray.Length
                    namelist.Clear()
                    namelist.Add(narray)
                ElseIf narray.Length = maxarrayNum Then
                    namelist.Add(narray)
                End If
            End If
        Next

        ' A single candidate is used whole. With several candidates only their common leading
        ' segments remain. Example: "App.A" and "App.B" with no type directly in "App" give
        ' ["App"].
        If namelist.Count = 1 Then
            gNamespace = getFullNameFromArray(namelist(0))
        Else
            gNamespace = GetSameNameFromList(namelist, maxarrayNum)
        End If
    End Sub
    '共通のネームスペース名を取得------------------------------------------------------
    Function GetSameNameFromList(ByVal namelist As List(Of String()), ByVal num As Integer) As String
        ' Collects segment i from the first candidate while checkSameNameList confirms that every
        ' candidate agrees there, and stops at the first disagreement. Example: ["App","A"] and
        ' ["App","B"] with num 2 give ["App"].
        Dim retlist As New List(Of String)
        'サブルーチン
        If num >= 1 Then
            For i = 0 To num - 1
                If checkSameNameList(namelist, i) Then
                    retlist.Add((namelist(0)(i)))
                Else
                    Exit For
                End If
            Next
        End If
        Return (getFullNameFromList(retlist))
    End Function
    'リスト中の名前が同一か判定---------------------------------------------------------
    Function checkSameNameList(ByVal namelist As List(Of String()), ByVal idx As Integer) As Boolean
        ' With one candidate or none, the loop is skipped and True is returned for any idx. A
        ' candidate shorter than idx makes the answer False.
        If namelist.Count > 1 Then
            Dim refname As String = String.Empty
            If namelist(0).Length > idx Then
                refname = namelist(0)(idx).Trim.ToUpper
            Else
                Return (False)
            End If
            For i = 1 To namelist.Count - 1
                If namelist(i).Length > idx Then
                    If Not refname = namelist(i)(idx).Trim.ToUpper Then Return (False)
                Else
                    Return (False)
                End If
            Next
        End If
        Return (True)
    End Function
    'ユーザーネームスペース判定-----------------------------------------------------------------
    Function checkUserNamespace(ByVal usernamespace As String, ByVal namespaceStr As String) As Boolean
        ' Examples with root "App": "App.My" and "App.My.Resources" give False, "App" and
        ' "App.Forms" give True, and "AppX" gives False because a '.' must follow the root. The
        ' exact-match test is case-sensitive, while the prefix tests ignore case.
        Dim name As String
        'MyNamespace?-----------------------------
        name = usernamespace + ".My"
        If namespaceStr.ToUpper = name.ToUpper Then Return (False)
        name += "."
        ' The length guard keeps Mid from comparing a namespace that is too short to contain the
        ' "My." prefix plus more text.
        If namespaceStr.Length > name.Length + 1 Then
            If Mid(namespaceStr, 1, name.Length).ToUpper = name.ToUpper Then Return (False)
        End If
        '--ユーザーネームスペース判定------------------------
        If usernamespace = namespaceStr Then Return (True)
        If namespaceStr.Length > usernamespace.Length + 1 Then
            name = usernamespace + "."
            If Mid(namespaceStr, 1, name.Length).ToUpper = name.ToUpper Then
                Return (True)
            End If
        End If
        Return (False)
    End Function
    'サブクラスリストを本体クラスに挿入----------------------------------------------------
    Sub InsertSubClassList(ByVal classlist As List(Of ClsClassInfo), ByVal subclasslist As List(Of ClsClassInfo), ByVal dosort As Boolean)

        ' After sorting, a parent name such as "App.A.B" comes before "App.A.B.C". A deeper nested
        ' class then finds its parent already inserted. Without the sort, this depends on the
        ' order GetTypes returned.
        If dosort Then subclasslist.Sort(AddressOf SortClassByName)    'クラスリストをソート

        ' subclasslist holds the nested classes collected by LoadAssemblyMain, with full names
        ' already using '.' instead of '+'.
        Dim itmp As Integer
        Dim isubclass As Integer
        Dim fullname As String, parentName As String
        Dim classinfo As ClsClassInfo
        For isubclass = 0 To subclasslist.Count - 1
            fullname = subclasslist(isubclass).fullName
            ' The parent name is upper-cased here because insertSubClassSub compares its prefix
            ' against upper-cased class names and does not upper-case its own argument.
            parentName = GetParentClassName(fullname).ToUpper
            ' A nested class whose parent is missing, for example because the parent was filtered
            ' out or not yet inserted, is dropped from the catalogue after the message.
            Dim flg As Boolean = insertSubClassSub(classlist, parentName, subclasslist(isubclass))
            If Not flg Then
                gMessagelist.Add("サブクラス'" + fullname + "'の親クラスが見つかりませんでした")
            End If
        Next
        '各クラスのサブクラス情報をソート
        If dosort Then
            For itmp = 0 To classlist.Count - 1
                classinfo = classlist(itmp)
                classinfo.subClassList.Sort(AddressOf SortClassByName)
                classlist(itmp) = classinfo
            Next

            classlist.Sort(AddressOf SortClassByName)

        End If

    End Sub
    'サブクラスの挿入のサブルーチン------------------------------------------------
    Function insertSubClassSub(ByVal classlist As List(Of ClsClassInfo), ByVal fullname As String, ByVal subclassinfo As ClsClassInfo) As Boolean
        'クラスリストの中から目的のクラス名を探す
        Dim iclass As Integer
        ' Depth-first search for the parent. It descends only into a class whose full name
        ' followed by '.' starts the target name, so one branch is explored per level, and it adds
        ' to the first list whose owner matches exactly.
        Dim classinfo As ClsClassInfo
        Dim flg As Boolean

        For iclass = 0 To classlist.Count - 1
            classinfo = classlist(iclass)
            'ヒットした場合
            If classinfo.fullName.ToUpper = fullname.ToUpper Then
                classinfo.subClassList.Add(subclassinfo)
                classlist(iclass) = classinfo
                Return (True)
            Else
                'ヒットしなかった場合
                If classinfo.fullName.Length < fullname.Length AndAlso Left(fullname, classinfo.fullName.Length + 1) = classinfo.fullName.ToUpper + "." Then
                    flg = insertSubClassSub(classinfo.subClassList, fullname, subclassinfo)
                    If flg Then Return (True)

                End If
            End If

        Next
        Return (False)

    End Function
    '派生クラスの取得（目的のクラスリストを配列に加える）
    Function GetRelativeClassInfo(ByVal sourceinfo As typSourceInfo, ByVal relativeclass As String, ByVal typclasslist As List(Of ClsClassInfo)) As Boolean


        ' A negative iclass means the source position is not inside any known class, so there is
        ' no scope to search from.
        If sourceinfo.iclass < 0 Then Return (False)
        Dim iresult As Integer

        'まず、派生クラスや自分の属するクラスから捜索
        Dim curclass As String = sourceinfo.classinfo.fullName
        ' The search begins among the nested classes of the current class and widens one enclosing
        ' scope at a time until it reaches the root namespace.
        Dim classlist As List(Of ClsClassInfo) = sourceinfo.classinfo.subClassList

        ' Example: current class "App.Outer" and relativeclass "Inner" first look for
        ' "App.Outer.Inner" in Outer's nested list. On -2, the search moves to the parent's list
        ' and tries again there.
        While Not curclass = String.Empty
            iresult = GetRelativeClassInfoSub(classlist, curclass, relativeclass)
            Select Case iresult
                Case -1
                    ' -1 means part of the path matched and the rest did not, so no wider scope is
                    ' tried.
                    Return (False)
                Case -2
                    '親クラスの検索
                    If curclass.ToUpper = gNamespace.ToUpper Then
                        Exit While
                    End If
                    curclass = GetParentClassName(curclass)
                    If curclass.Trim = String.Empty Then Return (False)
                    If Not (curclass.ToUpper = gNamespace.ToUpper) Then
                        Dim aClassInfo As New ClsClassInfo
                        ' An enclosing class that cannot be found in the tree ends the whole
                        ' search with False. The root-qualified and import searches below are then
                        ' skipped.
                        If Not getClassInfo(gClassList, curclass, aClassInfo) Then Return (False)
                        classlist = aClassInfo.subClassList

                    Else
                        ' The parent is the root namespace itself, so the top-level list is
                        ' searched.
                        classlist = gClassList    'ここがメインクラス（最上級クラス？）でない限り、通りえない
                    End If
                Case Else
                    '新規クラスのエントリー
                    entryClassList(typclasslist, classlist(iresult))

                    ' The hit is added to typclasslist only if no class with the same full name is
                    ' there yet. The list can therefore be shared across many calls without
                    ' duplicates.
                    Return (True)
            End Select
        End While

        '同じネームスペース内にある場合の検索(ルートからのクラス情報）

        If Left(relativeclass, gNamespace.Length + 1).ToUpper = gNamespace.ToUpper + "." Then
            Dim relativeclass2 As String = Mid(relativeclass, gNamespace.Length + 2)
            classlist = gClassList
            iresult = GetRelativeClassInfoSub(classlist, gNamespace, relativeclass2)
            Select Case iresult
                Case -1
                    Return (False)
                Case -2
                    ' 何もしない
                Case Else
                    '新規クラスのエントリー
                    entryClassList(typclasslist, classlist(iresult))
                    Return (True)
            End Select
        End If

        'インポート文から検索
        Dim isource As Integer
        ' Imports are tried in the order of importslist, and the first import that resolves the
        ' name wins.
        For isource = 0 To sourceinfo.importslist.Count - 1
            'フルクラス名の検索
            Dim aClassInfo1 As ClsClassInfo = Nothing
            ' An import that names a class lets its nested classes be found by their short names.
            If getClassInfo(gClassList, sourceinfo.importslist(isource).namespace, aClassInfo1) Then
                classlist = aClassInfo1.subClassList
                curclass = sourceinfo.importslist(isource).namespace
                iresult = GetRelativeClassInfoSub(classlist, curclass, relativeclass)
                Select Case iresult
                    Case -2, -1
                        '次のインポート文へ
                        Continue For
                    Case Else
                        '新規クラスのエントリー
                        entryClassList(typclasslist, classlist(iresult))
                        Return (True)
                End Select
            End If
            'ネームスペースから派生したクラス作成－ここは誤作動の可能性がある
            Dim subclasslist1 As New List(Of ClsClassInfo)
            ' Otherwise, the top-level classes whose names start with the import followed by '.'
            ' form the search list.
            For isubclass = 0 To gClassList.Count - 1
                Dim clsName As String = gClassList(isubclass).fullName
                If checkimportclassstring(clsName, sourceinfo.importslist(isource).namespace) Then

                    subclasslist1.Add(gClassList(isubclass))

                End If
            Next
            'サブクラスの場合、相対クラス名の検索
            If subclasslist1.Count > 0 Then
                curclass = sourceinfo.importslist(isource).namespace
                iresult = GetRelativeClassInfoSub(subclasslist1, curclass, relativeclass)
                Select Case iresult
                    Case -2, -1
                        ' 何もしない
                    Case Else
                        '新規クラスのエントリー
                        entryClassList(typclasslist, subclasslist1(iresult))
                        Return (True)
                End Select
            End If
        Next
        Return (False)
    End Function
    'インポート文つき全クラス名取得・確認
    Function checkimportclassstring(ByVal iclass As String, ByVal importstring As String) As Boolean
        ' Case-sensitive prefix test requiring at least one character after the dot. Example:
        ' import "App.Util" matches "App.Util.Helper" but neither "App.Util" itself nor
        ' "App.Utility".
        If iclass.Length > importstring.Length + 1 AndAlso
            Mid(iclass, 1, importstring.Length + 1) = importstring + "." Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    'クラスの相互参照をEntryする（メソッドが定まってないとき）
    Sub EntryReferenceClassInfo(ByVal sourceinfo As typSourceInfo, ByVal classlist As List(Of ClsClassInfo))
        ' Records each class in classlist both ways: as called by the current method (when one is
        ' set) and by the current class, and the current class as a caller of it. entryClassList
        ' prevents duplicates on repeated calls.
        Dim aClassInfo As ClsClassInfo
        Dim aMethodInfo As ClsMethodInfo
        'クラスの相互参照をEntry
        For Each aClassInfo In classlist
            'クラス参照リストへのエントリー
            If Not sourceinfo.imethod < 0 Then
                aMethodInfo = sourceinfo.classinfo.methodList(sourceinfo.imethod)
                entryClassList(aMethodInfo.callClassList, aClassInfo)
            End If
            entryClassList(sourceinfo.classinfo.callClassList, aClassInfo)
            '被参照クラスリストへのエントリー
            entryClassList(aClassInfo.calledClassList, sourceinfo.classinfo)
        Next
    End Sub
    'classsub-----------------------------------------------------------------
    Function GetRelativeClassInfoSub(ByRef classlist As List(Of ClsClassInfo), ByVal curClass As String, ByVal relativeclass As String) As Integer
        ' classlist is ByRef because a hit found while walking segments replaces the caller's list
        ' with the nested list that holds the returned index. Callers must index the same variable
        ' they passed, as they do with classlist(iresult).
        Dim relationarray() As String = relativeclass.Split("."c)
        If relationarray.Length > 0 Then

            Dim outclass As String = curClass
            ' The whole dotted name is tried first. Example: curClass "App.Outer" and
            ' relativeclass "Inner.Deep" try "App.Outer.Inner.Deep". Then "App.Outer.Inner" is
            ' tried, and on a hit the search descends into its nested list for
            ' "App.Outer.Inner.Deep".
            Dim allclass As String = outclass + "." + relativeclass

            Dim tmp As Integer = GetIndexOfFullNameClass(classlist, allclass)
            If tmp >= 0 Then
                Return (tmp)
            Else
                ' classhit separates two outcomes. -1 means a prefix was found but a later segment
                ' was not. -2 means even the first segment was missing, which lets the caller try
                ' a wider scope.
                Dim classhit As Boolean = False
                For i = 0 To relationarray.Length - 1
                    ' With an empty curClass no leading dot is added, so the walk starts from the
                    ' bare first segment.
                    If outclass <> String.Empty Then
                        outclass += "."
                    End If
                    outclass += relationarray(i)
                    tmp = GetIndexOfFullNameClass(classlist, outclass)
                    If tmp >= 0 Then
                        classhit = True
                        If i = relationarray.Length - 1 Then
                            Return (tmp)
                        Else
                            ' For the next segment, the walk continues inside the nested classes
                            ' of the class just found.
                            classlist = classlist(tmp).subClassList
                        End If
                    Else
                        If classhit Then
                            Return (-1) '見つかったが、最後までいかなかった場合
                        Else
                            Return (-2) '見つからない場合
                        End If
                    End If
                Next
            End If
        Else
            Return (-1)
        End If
    End Function

    'publicフィールドの履行
    Function getPublicFieldList(ByVal clist As List(Of ClsClassInfo)) As List(Of ClsFieldInfo)
        ' Classes are chosen by the Sealed bit alone. NotInheritable classes and VB Modules, which
        ' compile to sealed types, contribute their fields, while other classes contribute none,
        ' whatever their access.
        Dim flist As New List(Of ClsFieldInfo)
        For i = 0 To clist.Count - 1
            Dim tattr As TypeAttributes = clist(i).attributes
            Dim tmplist As List(Of ClsFieldInfo)
            'パブリッククラスの場合----------------------------------------
            If (tattr And TypeAttributes.Sealed) = TypeAttributes.Sealed Then
                tmplist = clist(i).fieldList    'パブリッククラスのフィールドリストを作る
                For j = 0 To tmplist.Count - 1
                    Dim attre As FieldAttributes = tmplist(j).attributes    'フィールドのアタッチメントを取得
                    ' The access part of FieldAttributes is a masked number, not a set of flags,
                    ' so this bit test drops Private (1), Friend (3) and Protected Friend (5) and
                    ' keeps Public (6), Protected (4) and Private Protected (2). Properties were
                    ' stored as Public, so they always pass.
                    If (attre And FieldAttributes.Private) <> FieldAttributes.Private Then    'プライベートでなかったら
                        flist.Add(tmplist(j))    'フィールドリストに登録
                    End If

                Next
            End If
        Next
        '取得したフィールドリストを返し値にする
        Return (flist)

    End Function
    'publicメソッドの履行
    Function getPublicMethodList(ByVal clist As List(Of ClsClassInfo)) As List(Of ClsMethodInfo)
        ' Uses the same Sealed-class test as getPublicFieldList. Constructors are methodList
        ' entries, so they are returned too when their access passes the test.
        Dim mlist As New List(Of ClsMethodInfo)
        For i = 0 To clist.Count - 1
            Dim tattr As TypeAttributes = clist(i).attributes
            Dim tmplist As List(Of ClsMethodInfo)
            'パブリッククラスの場合----------------------------------------
            If (tattr And TypeAttributes.Sealed) = TypeAttributes.Sealed Then
                tmplist = clist(i).methodList    'パブリッククラスのメソッドリストを作る
                For j = 0 To tmplist.Count - 1
                    Dim attre As MethodAttributes = tmplist(j).attributes    'メソッドのアタッチメントを取得
                    ' MethodAttributes uses the same access numbers, so Private, Friend and
                    ' Protected Friend methods are dropped, and Public, Protected and Private
                    ' Protected methods are kept.
                    If (attre And MethodAttributes.Private) <> MethodAttributes.Private Then    'プライベートでなかったら
                        mlist.Add(tmplist(j))    'メソッドリストに登録
                    End If

                Next
            End If
        Next
        '取得したメソッドリストを返し値にする
        Return (mlist)

    End Function

    'クラスインフォの取得（メインクラスもサブクラスも処理）フルクラス名から
    Function getClassInfo(ByVal classlist As List(Of ClsClassInfo), ByVal fullname As String, ByRef classinfo As ClsClassInfo) As Boolean
        ' The name is normalised by GetNestestFieldType before any comparison. Matching ignores
        ' case on both sides, unlike insertSubClassSub. On a miss, classinfo is left as the caller
        ' passed it.
        fullname = GetNestestFieldType(fullname)
        ' サブルーチン
        'クラスリストの中から目的のクラス名を探す

        For iclass As Integer = 0 To classlist.Count - 1

            Dim aclassinfo As ClsClassInfo = classlist(iclass)
            'ヒットした場合
            If aclassinfo.fullName.ToUpper = fullname.ToUpper Then
                classinfo = aclassinfo
                Return (True)
            Else

                'ヒットしなかった場合
                If aclassinfo.fullName.Length < fullname.Length AndAlso
                    Left(fullname, aclassinfo.fullName.Length + 1).ToUpper = aclassinfo.fullName.ToUpper + "." Then
                    If Not getClassInfo(aclassinfo.subClassList, fullname, classinfo) Then
                        Continue For
                    Else
                        Return (True)
                    End If

                End If
            End If
        Next

        Return (False)
    End Function
    'クラスインフォの取得（フルクラス名から検索）
    Function GetIndexOfFullNameClass(ByVal classlist As List(Of ClsClassInfo), ByVal name As String) As Integer
        'サブルーチン
        If Not classlist Is Nothing Then
            For iclass = 0 To classlist.Count - 1
                If classlist(iclass).fullName.ToUpper = name.ToUpper Then
                    Return (iclass)
                End If
            Next
        End If
        Return (-1)
    End Function
    'インデックス番号の取得（短いクラス名から検索）
    Function GetIndexOfShortNameClass(ByVal classlist As List(Of ClsClassInfo), ByVal name As String) As Integer
        ' サブルーチン
        If Not classlist Is Nothing Then
            ' Matches the name without namespace, one level only. With two classes of the same
            ' short name, the first in list order is returned.
            For iclass = 0 To classlist.Count - 1
                If classlist(iclass).name.ToUpper = name.ToUpper Then    '名前が一致したら
                    Return (iclass)                            '値を返す
                End If
            Next
        End If
        Return (-1)
    End Function
    'クラスリストへのエントリー--------------------------------------------------------
    Sub entryClassList(ByVal classlist As List(Of ClsClassInfo), ByVal classinfo As ClsClassInfo)
        ' Treats the list as a set keyed by full name, ignoring case. A second entry with the same
        ' name is not added, even if its other data differs.
        Dim iclass As Integer
        iclass = GetIndexOfFullNameClass(classlist, classinfo.fullName)
        If iclass < 0 Then
            classlist.Add(classinfo)
        End If
    End Sub
    'メソッド情報の取得（引数の型から検索していく）
    Function GetIndexOfMethodName(ByVal methodlist As List(Of ClsMethodInfo), ByVal name As String, ByVal flist As List(Of ClsFieldInfo)) As Integer
        '謎のシャープを取る-----------------------------------------------------------------
        If Left(name, 1) = "#" Then Mid(name, 1, 1) = "."
        Dim imethod As Integer
        For imethod = 0 To methodlist.Count - 1
            'メソッドリストとターゲット引数リストの要素数の取得
            If methodlist(imethod).name = name AndAlso methodlist(imethod).paramList.Count = flist.Count Then
                '要素ごとの型のチェック
                ' フルタイプを取る
                Dim chk As Boolean = True    '同一タイプが満たされているかのフラグ

                Dim iarg As Integer
                Dim fulltype1 As String
                Dim fulltype2 As String
                For iarg = 0 To flist.Count - 1
                    ' Both sides drop generic arity marks before comparison, so
                    ' "List`1[System.String]" and "List{System.String}" compare equal, ignoring
                    ' case.
                    fulltype1 = ConvertTypeNameWithOutNoiseWord(methodlist(imethod).paramList(iarg).fieldType)
                    fulltype2 = ConvertTypeNameWithOutNoiseWord(flist(iarg).fieldType)
                    If fulltype1.ToUpper <> fulltype2.ToUpper Then
                        chk = False
                        Exit For
                    End If
                Next
                If chk Then    '引数リストが一致した場合
                    Return (imethod)    'インデックス番号を返す
                End If
            End If
        Next
        Return (-1)
    End Function
    'ノイズワードのない型名の作成（クラス配列のインデックスと{}を[]に変更する以外）
    Function ConvertTypeNameWithOutNoiseWord(ByVal str As String) As String
        ' Example: "System.Collections.Generic.List`1[System.String]" becomes
        ' "System.Collections.Generic.List[System.String]". The backquote starts skipping, and the
        ' skip ends at the next '.', '[' or ']', which is kept.
        Dim samestr As String = str.Replace("{"c, "["c)
        samestr = samestr.Replace("}"c, "]"c)
        Dim retstr As String = String.Empty
        Dim ich As Integer
        Dim ignoreFlg As Boolean = False
        For ich = 1 To samestr.Length
            If ignoreFlg Then
                If ".[]".IndexOf(Mid(samestr, ich, 1)) >= 0 Then ignoreFlg = False

            Else
                If Mid(samestr, ich, 1) = "`" Then ignoreFlg = True
            End If
            If Not ignoreFlg Then retstr += Mid(samestr, ich, 1)
        Next
        Return (retstr)
    End Function

    'メソッドNOの取得
    Function GetIndexOfMethodNo(ByVal mlist As List(Of ClsMethodInfo), ByVal minfo As ClsMethodInfo) As Integer
        ' A method is identified by its class name, ignoring case, plus methodno. Since methodno
        ' is its position in the class's final methodList, this holds only while that list is not
        ' reordered.
        Dim imtd As Integer
        For imtd = 0 To mlist.Count - 1
            If mlist(imtd).classname.ToUpper = minfo.classname.ToUpper And mlist(imtd).methodno = minfo.methodno Then
                Return (imtd)
            End If
        Next
        Return (-1)
    End Function
    'メソッドリストへのエントリー
    Sub entryMethodList(ByVal methodlist As List(Of ClsMethodInfo), ByVal minfo As ClsMethodInfo)
        ' Adds the method unless one with the same class and methodno is already in the list.
        Dim imethd As Integer = GetIndexOfMethodNo(methodlist, minfo)
        If imethd < 0 Then methodlist.Add(minfo)
    End Sub
    'メソッド情報の取得（短縮型から検索）
    Function GetIndexOfMethodNameByShortType(ByVal methodlist As List(Of ClsMethodInfo), ByVal name As String, ByVal flist As List(Of ClsFieldInfo)) As Integer

        '謎のシャープを取る---------------------------------------------
        If Left(name, 1) = "#" Then
            Mid(name, 1, 1) = "."
        ElseIf name.ToUpper = "NEW" Then
            name = ".ctor"
        End If
        '----------------------------------------------------------------
        Dim imethod As Integer
        For imethod = 0 To methodlist.Count - 1

            If methodlist(imethod).name.ToUpper = name.ToUpper AndAlso methodlist(imethod).paramList.Count = flist.Count Then
                'パラメータの数が同じな場合----------
                Dim chk As Boolean = True
                Dim iarg As Integer

                For iarg = 0 To flist.Count - 1
                    If Not isTypeEqual(methodlist(imethod).paramList(iarg).fieldType, flist(iarg).fieldType) Then
                        chk = False
                        Exit For
                    End If
                Next
                If chk Then    '引数リストが一致した場合
                    Return (imethod)    'インデックス番号を返す
                End If
            End If
        Next
        Return (-1)
    End Function
    'メソッド情報の取得（引数の数から検索）
    Function GetIndexOfMethodNameByArgsNum(ByRef methodlist As List(Of ClsMethodInfo), ByVal name As String, ByVal argsnum As Integer, ByVal paniclist As List(Of Integer)) As Integer

        '謎のシャープを取る-----------------------------------------------------------------
        paniclist.Clear()
        If Left(name, 1) = "#" Then
            Mid(name, 1, 1) = "."
        ElseIf name.ToUpper = "NEW" Then
            name = ".ctor"
        End If
        '----------------------------------------------------------------------------------

        Dim retval As Integer = -1
        Dim imethod As Integer

        For imethod = 0 To methodlist.Count - 1
            '名前が同じで、パラメータの数が同じ（または引数の数が-1）な場合
            If methodlist(imethod).name.ToUpper = name.ToUpper AndAlso (methodlist(imethod).paramList.Count = argsnum Or argsnum = -1) Then
                If retval = -1 Then
                    retval = imethod
                Else
                    methodlist(retval).panicFlag = True
                    methodlist(imethod).panicFlag = True

                End If
                paniclist.Add(imethod)

            End If
        Next

        Return (retval)

    End Function

    'メソッド名から番地を検索
    Function GetIndexOfFirstMethodName(ByVal methodlist As List(Of ClsMethodInfo), ByVal name As String) As Integer
        '謎のシャープを取る-----------------------------------------------------------------
        If Left(name, 1) = "#" Then
            Mid(name, 1, 1) = "."
        ElseIf name.ToUpper = "NEW" Then
            name = ".ctor"
        End If
        '----------------------------------------------------------------------------------
        For imethod = 0 To methodlist.Count - 1
            If methodlist(imethod).name.ToUpper = name.ToUpper Then
                Return (imethod)
            End If
        Next
        Return (-1)

    End Function

    'メソッド名から（同名の）全てのメソッドの引数リストを取得する
    Function GetMethodArgLists(ByVal methodlist As List(Of ClsMethodInfo), ByVal name As String) As List(Of List(Of ClsFieldInfo))
        ' Returns one parameter list per method with that name, in methodList order, letting a
        ' caller test overloads itself. An unknown name gives an empty list.
        Dim retlist As New List(Of List(Of ClsFieldInfo))
        '謎のシャープを取る-----------------------------------------------------------------
        If Left(name, 1) = "#" Then
            Mid(name, 1, 1) = "."
        ElseIf name.ToUpper = "NEW" Then
            name = ".ctor"
        End If
        '----------------------------------------------------------------------------------
        For imethod = 0 To methodlist.Count - 1
            If methodlist(imethod).name.ToUpper = name.ToUpper Then
                retlist.Add(methodlist(imethod).paramList)
            End If
        Next
        Return (retlist)

    End Function

    '完全な形の名称と短縮された名称が合致しているか判定
    Function isTypeEqual(ByVal fullType As String, ByVal shorttype As String) As Boolean
        'クラス文字列とブラケットの分割
        Dim flclass As String = String.Empty, flgen As String = String.Empty
        ' Each type name is split by DivideBlacketString into two parts. The first parts are
        ' compared segment by segment, and the second parts are compared by the rules below.
        DivideBlacketString(fullType, flclass, flgen)
        Dim sfclass As String = String.Empty, sfgen As String = String.Empty
        DivideBlacketString(shorttype, sfclass, sfgen)

        'クラス文字列の比較
        If Not LongNameShortNameCompare(flclass, sfclass) Then Return (False)
        'リストだった場合
        If Right(fullType, 1) = "]" Then Return (isTypeEqual(flgen, sfgen))

        'すべてのワードがマッチングすれば、トゥルー
        If flgen.Trim = sfgen.Trim Then Return (True)
        Return (False)

    End Function
    '完全な形の名称と短縮された名称が合致しているか判定
    Function LongNameShortNameCompare(ByVal longname As String, ByVal shortname As String) As Boolean
        ' Segments are compared from the right, so the short name may leave out any number of
        ' leading namespace segments but never add any. Each long segment passes through
        ' GetLastWord and each short one through getSystemTypeFromVBType, so the keyword Integer
        ' can match Int32.
        Dim flparam() As String = longname.Split("."c)
        Dim sfparam() As String = shortname.Split("."c)
        If sfparam.Length > flparam.Length Then Return (False)
        For iparam As Integer = 0 To sfparam.Length - 1
            Dim isf As Integer = sfparam.Length - 1 - iparam
            Dim ifl As Integer = flparam.Length - 1 - iparam
            If GetLastWord(flparam(ifl)).ToUpper <> getSystemTypeFromVBType(sfparam(isf)).ToUpper Then
                Return (False)
            End If
        Next
        Return (True)
    End Function
    'フィールドリストから番地を検索
    Function GetIndexOfFieldName(ByVal flist As List(Of ClsFieldInfo), ByVal name As String) As Integer
        ' The name passes through GetNameWithoutBlacket before a case-insensitive match.
        ' Properties are in fieldList too, so they are found the same way as fields.
        Dim fname As String = GetNameWithoutBlacket(name).ToUpper
        ' サブルーチン
        For i = 0 To flist.Count - 1    'リストを追える限り
            If flist(i).name.ToUpper = fname Then    '名前が一致したら
                Return (i)                    '値を返す
            End If
        Next
        Return (-1)
    End Function


    'クラス情報ソート
    Function SortClassByName(ByVal x As ClsClassInfo, ByVal y As ClsClassInfo) As Integer
        ' Trimmed, upper-cased comparison of full names. It serves as the sort key for both
        ' top-level and nested class lists.
        If x.fullName.Trim.ToUpper = y.fullName.Trim.ToUpper Then Return (0)
        If x.fullName.Trim.ToUpper > y.fullName.Trim.ToUpper Then Return (1)
        Return (-1)
    End Function
    ''' <summary>
    ''' Orders by source file first, then by full name.
    ''' </summary>
    Function SortClassByFileName(ByVal x As ClsClassInfo, ByVal y As ClsClassInfo) As Integer
        ' Classes from the same source file end up together, ordered by full name inside each
        ' file.
        If x.sourceFile.ToUpper > y.sourceFile.ToUpper Then Return (1)
        If x.sourceFile.ToUpper < y.sourceFile.ToUpper Then Return (-1)
        If x.fullName.Trim.ToUpper = y.fullName.Trim.ToUpper Then Return (0)
        If x.fullName.Trim.ToUpper > y.fullName.Trim.ToUpper Then Return (1)
        Return (-1)
    End Function

    'メソッド情報ソート
    Function SortMethodByName(ByVal x As ClsMethodInfo, ByVal y As ClsMethodInfo) As Integer
        ' Example: Add(a) sorts before Add(a, b), and both sort before Clear(). Equal names with
        ' equal counts return 0.
        If x.name.Trim.ToUpper = y.name.Trim.ToUpper Then
            If x.paramList.Count = y.paramList.Count Then
                Return (0)
            ElseIf x.paramList.Count > y.paramList.Count Then
                Return (1)
            Else
                Return (-1)
            End If
        End If
        If x.name.Trim.ToUpper > y.name.Trim.ToUpper Then Return (1)

        Return (-1)

    End Function

    ''' <summary>
    ''' Compares names ignoring case but, unlike the other sort helpers, without trimming.
    ''' </summary>
    Function SortListWithIndexByName(ByVal x As TypListWithIndex, ByVal y As TypListWithIndex) As Integer
        If x.name.ToUpper = y.name.ToUpper Then Return (0)
        If x.name.ToUpper > y.name.ToUpper Then Return (1)

        Return (-1)
    End Function
    ''' <summary>
    ''' Returns the first entry whose name matches, ignoring case, or -1.
    ''' </summary>
    Function IndexOfListWithIndex(ByVal nlist As List(Of TypListWithIndex), ByVal name As String) As Integer
        For i = 0 To nlist.Count - 1
            If nlist(i).name.ToUpper = name.ToUpper Then Return (i)
        Next
        Return (-1)
    End Function
    Function SortFieldByName(ByVal x As ClsFieldInfo, ByVal y As ClsFieldInfo) As Integer
        If x.name.Trim.ToUpper = y.name.Trim.ToUpper Then Return (0)
        If x.name.Trim.ToUpper > y.name.Trim.ToUpper Then Return (1)
        Return (-1)
    End Function
    ''' <summary>
    ''' Trimmed, case-insensitive order by event name, matching the rule in SortFieldByName.
    ''' </summary>
    Function SortEventList(ByVal x As ClsEventInfo, ByVal y As ClsEventInfo) As Integer
        If x.name.Trim.ToUpper = y.name.Trim.ToUpper Then Return (0)
        If x.name.Trim.ToUpper > y.name.Trim.ToUpper Then Return (1)
        Return (-1)
    End Function
    ''' <summary>
    ''' Looks an event up by the name of its handler method, ignoring letter case.
    ''' </summary>
    Function IndexOfEventListByMethodName(ByVal elist As List(Of ClsEventInfo), ByVal mname As String) As Integer
        ' Returns the first event whose handler matches, so with several events on one handler
        ' only the first is found.
        For i = 0 To elist.Count - 1
            Dim minfo As ClsMethodInfo = elist(i).methodinfo
            If mname.ToUpper = minfo.name.ToUpper Then Return (i)
        Next
        Return (-1)
    End Function
    ''' <summary>
    ''' Only VB keywords whose name differs from the .NET type are mapped. String, Boolean, Double
    ''' and similar keywords already equal the last segment.
    ''' </summary>
    Function getSystemTypeFromVBType(ByVal vbtyp As String) As String
        Select Case vbtyp.ToUpper
            Case "SHORT" : Return ("Int16")
            Case "INTEGER" : Return ("Int32")
            Case "LONG" : Return ("Int64")
            Case "DATE" : Return ("DateTime")
            Case Else : Return (vbtyp)
        End Select
    End Function
    'クラスの再帰的カウント

    Function GetSubClassNum(ByRef classlist As List(Of ClsClassInfo), ByVal prefix As String) As Integer
        ' Writes hierarchical numbers into classno and returns the total number of classes, nested
        ' ones included. Example: prefix "" and list [A, B], where A holds one nested class, give
        ' A "1", its nested class "1.1", B "2", and a return of 3.
        Dim num As Integer = 0
        For i = 0 To classlist.Count - 1
            Dim classinfo As ClsClassInfo = classlist(i)
            ' Numbers follow the current list order, so any sorting must happen before this call
            ' or the numbers will not match the displayed order.
            classinfo.classno = prefix + (i + 1).ToString
            classlist(i) = classinfo
            If classlist(i).subClassList.Count > 0 Then
                num += GetSubClassNum(classlist(i).subClassList, classinfo.classno + ".")
            End If
            num += 1
        Next
        Return (num)
    End Function
    'ソースのないクラスを削除
    Function RemoveClassNoSource() As Boolean
        Dim cnt As Integer = 0
        ' The index advances only when nothing is removed, so the element that moved into the
        ' freed slot is still checked. Only top-level classes are examined.
        While cnt < gClassList.Count
            If gClassList(cnt).sourceFile.Trim = String.Empty Then
                gClassList.RemoveAt(cnt)
            Else
                cnt += 1
            End If
        End While
    End Function
    '名前から自分の名前を抜いた持っている文字列を取得する
    Function GetMiddleNameWithoutRoot(ByVal name As String, ByVal classname As String) As String
        ' Example: name "App.Calc.Sub1" with classname "App.Calc" gives "Sub1".
        If Left(name, classname.Length + 1).ToUpper = classname.ToUpper + "." Then
            Return (Mid(name, classname.Length + 2))
        ElseIf Left(name, grootname.Length + 1).ToUpper = gNamespace.ToUpper + "." Then
            Return (Mid(name, grootname.Length + 2))
        Else
            Return (name)
        End If
    End Function
    'クラスコメント情報の記入
    Sub SetClassInfo(ByVal fullname As String, ByVal summary As String, ByVal remarks As String)

        ' A class that is not found is skipped without a message. Only summary and remarks are
        ' replaced.
        Dim classinfo As ClsClassInfo = Nothing
        If getClassInfo(gClassList, fullname, classinfo) Then
            classinfo.summary = summary
            classinfo.remarks = remarks
        End If
    End Sub
    'メソッドコメントの記入
    Sub setMethodInfo(ByVal str As String, ByVal summary As String, ByVal remarks As String, ByVal returns As String, ByVal fclist As List(Of ClsFieldInfo))
        'メソッド名から、メソッドを抜き取る
        str = str.Trim
        '　フル名称を取得
        Dim ikakko As Integer = str.IndexOf("(")
        ' With no '(' or no closing ')', the whole string is the name and the parameter list is
        ' empty. paraml is then -2, so paramstr stays empty.
        If Not (Right(str, 1) = ")") Or ikakko < 0 Then
            ikakko = str.Length
        End If
        Dim fullname As String = Left(str, ikakko)
        Dim imtd As Integer
        Dim paramstr As String = String.Empty
        ' Length minus the index of '(' minus 2 drops both parentheses. In the example above, 40 -
        ' 12 - 2 = 26 characters starting after '('.
        Dim paraml As Integer = str.Length - ikakko - 2
        If paraml > 0 Then
            paramstr = Mid(str, ikakko + 2, paraml)
        End If
        ' In the example, the last '.' before '(' splits "App.Calc.Add" into class "App.Calc" and
        ' method "Add". A name with no dot cannot name a class and is ignored.
        imtd = fullname.LastIndexOf(".")
        If imtd < 0 Then Return
        Dim classname As String = Left(fullname, imtd)
        Dim methodname As String = Mid(fullname, imtd + 2)
        Dim classinfo As ClsClassInfo = Nothing
        If Not getClassInfo(gClassList, classname, classinfo) Then Return

        'メソッドを再度取得

        Dim paramlists() As String = paramstr.Split(","c)
        Dim argsparam As ClsFieldInfo
        Dim iary As Integer
        Dim argslist As New List(Of ClsFieldInfo)
        If Not paramstr.Trim = String.Empty Then
            For iary = 0 To paramlists.Length - 1
                argsparam = New ClsFieldInfo

                ' A trailing '@' is removed so the type equals the stored fieldType, from which
                ' reflection's '&' was already stripped for ByRef parameters.
                If Right(paramlists(iary), 1) = "@" Then
                    argsparam.fieldType = Left(paramlists(iary), paramlists(iary).Length - 1)
                Else
                    argsparam.fieldType = paramlists(iary)
                End If

                ' Only fieldType is set on these entries, because GetIndexOfMethodName compares
                ' nothing else of each parameter.
                argslist.Add(argsparam)

            Next

        End If

        ' The name match here is case-sensitive and the parameter count must be equal. When
        ' nothing matches, the comment is dropped without any message.
        imtd = GetIndexOfMethodName(classinfo.methodList, methodname, argslist)

        If imtd < 0 Then Return
        Dim aMethodInfo As ClsMethodInfo = classinfo.methodList(imtd)
        aMethodInfo.summary = summary
        aMethodInfo.remarks = remarks
        aMethodInfo.returnSummary = returns

        ' Parameter summaries are matched by name inside the method just found. The entries of
        ' fclist themselves are not altered.
        setParamListComments(aMethodInfo.paramList, fclist)

        classinfo.methodList(imtd) = aMethodInfo
    End Sub
    ''' <summary>
    ''' Parameters are matched by name. Only the summary is copied, and names with no match are
    ''' ignored.
    ''' </summary>
    Sub setParamListComments(ByVal flist As List(Of ClsFieldInfo), ByVal fclist As List(Of ClsFieldInfo))
        For i = 0 To fclist.Count - 1
            Dim ifld As Integer = MdlAsm.GetIndexOfFieldName(flist, fclist(i).name)
            If ifld >= 0 Then
                Dim afield As ClsFieldInfo = flist(ifld)
                afield.summary = fclist(i).summary
                flist(ifld) = afield
            End If
        Next
    End Sub

    ''' <summary>
    ''' Example: "App.Calc.Total" splits at the last '.' into class "App.Calc" and member "Total".
    ''' Properties are found too, since they were catalogued in fieldList.
    ''' </summary>
    Sub setFieldInfo(ByVal str As String, ByVal summary As String, ByVal remarks As String)
        Dim fullname As String = str.Trim
        'クラス名とフィールドの分割
        Dim iclass As Integer = fullname.LastIndexOf(".")
        If iclass < 0 Then Return
        Dim classname As String = Left(fullname, iclass)
        Dim fieldname As String = Mid(fullname, iclass + 2)
        'クラス情報の取得
        Dim classinfo As ClsClassInfo = Nothing
        If Not getClassInfo(gClassList, classname, classinfo) Then Return
        Dim ifld As Integer = GetIndexOfFieldName(classinfo.fieldList, fieldname)
        ' An unknown class or member leaves the catalogue unchanged, without a message.
        If ifld < 0 Then Return
        Dim aFieldInfo As ClsFieldInfo = classinfo.fieldList(ifld)
        aFieldInfo.summary = summary
        aFieldInfo.remarks = remarks
        classinfo.fieldList(ifld) = aFieldInfo
    End Sub

    'クラスリストをファイル名でソート
    Sub sortClassListByFileName(ByVal clist As List(Of ClsClassInfo))
        ' Sorts depth-first: nested lists are ordered before their parent list. Each level is
        ' sorted by SortClassByFileName, source file first and then full name.
        If clist.Count > 0 Then
            For i = 0 To clist.Count - 1
                Dim classinfo As ClsClassInfo = clist.Item(i)
                ' Recurses only into nested lists with more than one entry.
                If classinfo.subClassList.Count > 1 Then
                    sortClassListByFileName(classinfo.subClassList)
                    clist.Item(i) = classinfo
                End If
            Next
            ' The sort runs even for a single-entry list. Nested lists of one entry were simply
            ' not visited, since there is nothing to reorder.
            clist.Sort(AddressOf SortClassByFileName)
        End If
    End Sub
End Module
