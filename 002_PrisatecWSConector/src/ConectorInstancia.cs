/*
 * Loads an assembly from a path and builds an object of the named type, through either an instance
 * method or a static one hidden from COM.
 */
using System.Reflection;
using System.Runtime.InteropServices;

namespace Prisatec.WS.Conector
{
    public class ConectorInstancia
    {
        public object createInstance(string dllPath, string tipo)
        {
            Assembly a = Assembly.LoadFrom(dllPath);
          // Returns null if the assembly has no type with this name.
          return a.CreateInstance(tipo);           
        }

        [ComVisible(false)]
        public static object newInstance(string dllPath, string tipo)
        {
            Assembly a = Assembly.LoadFrom(dllPath);
            return a.CreateInstance(tipo);
        }
    }
}
