' Part of the stand-in for the browser engine (see Engine.vb). Run after the build, it writes
' mono-webkit.dll beside this assembly: the class Mono.WebKit.WebBrowser, which inherits Engine
' and implements Mono.WebBrowser.IWebBrowser. Each member of the interface calls Engine's public
' member of the same name and parameters; a member that Engine lacks does nothing, or throws
' NotSupportedException when it returns a value.
Imports System.Reflection
Imports System.Reflection.Emit

Namespace Mono.WebKit
    Module WrapperBuilder
        Sub Main()
            Dim folder As String = IO.Path.GetDirectoryName(GetType(Engine).Assembly.Location)
            Dim name As New AssemblyName("mono-webkit")
            Dim builder As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(name, AssemblyBuilderAccess.Save, folder)
            Dim wrapper As TypeBuilder = builder.DefineDynamicModule("mono-webkit", "mono-webkit.dll").DefineType(
                "Mono.WebKit.WebBrowser", TypeAttributes.Public, GetType(Engine), New Type() {GetType(IWebBrowser)})
            wrapper.DefineDefaultConstructor(MethodAttributes.Public)
            For Each member As MethodInfo In GetType(IWebBrowser).GetMethods()
                Dim parameters() As Type = member.GetParameters().Select(Function(p) p.ParameterType).ToArray
                Dim method As MethodBuilder = wrapper.DefineMethod(member.Name, MethodAttributes.Public Or MethodAttributes.Virtual Or
                    MethodAttributes.Final Or MethodAttributes.HideBySig Or MethodAttributes.NewSlot, member.ReturnType, parameters)
                Dim code As ILGenerator = method.GetILGenerator()
                Dim target As MethodInfo = GetType(Engine).GetMethod(member.Name, parameters)
                If target IsNot Nothing Then
                    For index As Integer = 0 To parameters.Length
                        code.Emit(OpCodes.Ldarg, index)
                    Next
                    code.Emit(OpCodes.Call, target)
                ElseIf member.ReturnType IsNot GetType(Void) Then
                    code.Emit(OpCodes.Newobj, GetType(NotSupportedException).GetConstructor(Type.EmptyTypes))
                    code.Emit(OpCodes.Throw)
                End If
                code.Emit(OpCodes.Ret)
                wrapper.DefineMethodOverride(method, member)
            Next
            wrapper.CreateType()
            builder.Save("mono-webkit.dll")
        End Sub
    End Module
End Namespace
