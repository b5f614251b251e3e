// Prints the full name of every NUnit test in the assemblies given, one a line, for .ci/run's run list.
using System;
using System.Linq;
using System.Reflection;

class ListTests {
    static void Main(string[] args) {
        foreach (string file in args) {
            Assembly assembly = Assembly.LoadFrom(file);
            Type[] types;
            try { types = assembly.GetTypes(); } catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
            foreach (Type type in types) {
                if (type.IsAbstract || !type.GetCustomAttributes(true).Any(a => a.GetType().Name == "TestFixtureAttribute")) continue;
                foreach (MethodInfo method in type.GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static))
                    if (method.GetCustomAttributes(true).Any(a => a.GetType().Name == "TestAttribute"))
                        Console.WriteLine(type.FullName + "." + method.Name);
            }
        }
    }
}
