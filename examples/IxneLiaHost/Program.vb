Imports System.Globalization
Imports System.Reflection
''' <summary>
''' Does the host's part: mono IxneLiaHost.exe Class.Method [Name:=Value ...] [arg ...]
''' Creates the class (unless the method is Shared), sets the named properties, converts each arg
''' to its parameter's type, calls the method and prints the result.
''' </summary>
Module Program
    ''' <summary>
    ''' Main runs on a single-threaded apartment thread, which Windows Forms dialogs and clipboard
    ''' access need when the invoked method uses them.
    ''' </summary>
    <STAThread>
    Function Main(args As String()) As Integer
        ' Exit code 2 means a usage error. A first argument such as "Cmd15_Zip.AddFilesFromFolder"
        ' passes this check; "Cmd15_Zip" alone does not.
        If args.Length = 0 OrElse Not args(0).Contains(".") Then
            Console.WriteLine("usage: IxneLiaHost.exe <Class>.<Method> [Name:=Value ...] [arg ...]")
            Return 2
        End If
        ' The split is at the last dot, so "Cmd15_Zip.AddFilesFromFolder" gives sClass "Cmd15_Zip"
        ' and sMethod "AddFilesFromFolder".
        Dim sClass As String = args(0).Substring(0, args(0).LastIndexOf("."c))
        Dim sMethod As String = args(0).Substring(sClass.Length + 1)
        ' The type is looked up case-insensitively in the assembly that holds ixneLiaResult, below
        ' the namespace IxneLia, and the lookup throws when it is not found.
        Dim t As Type = GetType(IxneLia.ixneLiaResult).Assembly.GetType("IxneLia." & sClass, True, True)
        ' Arguments containing ":=" are property settings; all others are positional values in
        ' their given order.
        Dim props = args.Skip(1).Where(Function(a) a.Contains(":=")).ToList()
        Dim values = args.Skip(1).Where(Function(a) Not a.Contains(":=")).ToArray()
        ' Picks the first method with a case-insensitive name match that takes the given values:
        ' at least as many parameters as values, and no more required parameters than values. With
        ' two values, M(a, b, Optional c) fits but M(a) does not.
        Dim m As MethodInfo = t.GetMethods().First(Function(x) String.Equals(x.Name, sMethod, StringComparison.OrdinalIgnoreCase) AndAlso
            x.GetParameters().Length >= values.Length AndAlso x.GetParameters().Count(Function(p) Not p.IsOptional) <= values.Length)
        ' Only instance methods get an object, built with the parameterless constructor.
        Dim obj As Object = If(m.IsStatic, Nothing, Activator.CreateInstance(t))
        For Each a In props
            ' Splits at the first ":=". The value is converted with the invariant culture, so
            ' decimals need a point ("1.5").
            Dim i As Integer = a.IndexOf(":=")
            Dim pi As PropertyInfo = t.GetProperty(a.Substring(0, i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase)
            pi.SetValue(obj, Convert.ChangeType(a.Substring(i + 2), pi.PropertyType, CultureInfo.InvariantCulture))
        Next
        Dim pars = m.GetParameters()
        Dim callArgs(pars.Length - 1) As Object
        For i As Integer = 0 To pars.Length - 1
            ' ByRef parameters are converted to their element type.
            Dim pt As Type = If(pars(i).ParameterType.IsByRef, pars(i).ParameterType.GetElementType(), pars(i).ParameterType)
            ' Missing trailing values take the parameter's default value. Enums are parsed by
            ' member name, ignoring case.
            callArgs(i) = If(i >= values.Length, pars(i).DefaultValue,
                If(pt.IsEnum, [Enum].Parse(pt, values(i), True), Convert.ChangeType(values(i), pt, CultureInfo.InvariantCulture)))
        Next
        ' An exception thrown inside the method arrives wrapped in a TargetInvocationException.
        Dim result As Object = m.Invoke(obj, callArgs)
        Print(result)
        ' The jobs of an instance also hand their result on in its Res, as the host reads it.
        Dim res As PropertyInfo = t.GetProperty("Res")
        ' Res is printed only when it is not the very object the method returned, which avoids
        ' printing the same result twice.
        If obj IsNot Nothing AndAlso res IsNot Nothing AndAlso Not result Is res.GetValue(obj) Then
            Console.WriteLine("Res:")
            Print(res.GetValue(obj))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' XML documents print as their markup and simple values print on one line. Any other object
    ''' prints one "Name: value" line per public property.
    ''' </summary>
    Private Sub Print(v As Object)
        If v Is Nothing Then
            Console.WriteLine("(Nothing)")
        ElseIf TypeOf v Is Xml.XmlDocument Then
            Console.WriteLine(CType(v, Xml.XmlDocument).OuterXml)
        ElseIf v.GetType().IsPrimitive OrElse TypeOf v Is String OrElse TypeOf v Is Date Then
            Console.WriteLine(v)
        Else
            For Each p In v.GetType().GetProperties()
                Console.WriteLine(p.Name & ": " & Convert.ToString(p.GetValue(v)))
            Next
        End If
    End Sub
End Module
