// Stand-in for System.Management (WMI), which Mono does not implement: only what MacAdd.Mac
// calls, for the class Win32_NetworkAdapterConfiguration, computed from this machine's adapters.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Net.NetworkInformation;

namespace System.Management
{
    public class ManagementClass
    {
        private readonly string _path;

        public ManagementClass(string path)
        {
            _path = path;
        }

        public ManagementObjectCollection GetInstances()
        {
            // Any other class name throws ArgumentException here, whereas WMI throws
            // ManagementException.
            if (!string.Equals(_path, "Win32_NetworkAdapterConfiguration", StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("Not found", "path");
            return new ManagementObjectCollection(NetworkInterface.GetAllNetworkInterfaces().Select(Configuracion));
        }

        private static ManagementBaseObject Configuracion(NetworkInterface adaptador)
        {
            byte[] mac = adaptador.GetPhysicalAddress().GetAddressBytes();
            bool loopback = adaptador.NetworkInterfaceType == NetworkInterfaceType.Loopback;
            var propiedades = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            propiedades["IPEnabled"] = adaptador.OperationalStatus == OperationalStatus.Up
                && adaptador.GetIPProperties().UnicastAddresses.Count > 0;
            propiedades["MACAddress"] = loopback || mac.Length == 0 ? null : string.Join(":", mac.Select(b => b.ToString("X2")));
            return new ManagementBaseObject(propiedades);
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementBaseObject> _objetos;

        internal ManagementObjectCollection(IEnumerable<ManagementBaseObject> objetos)
        {
            _objetos = objetos.ToList();
        }

        public IEnumerator GetEnumerator()
        {
            return _objetos.GetEnumerator();
        }
    }

    public class ManagementBaseObject
    {
        private readonly IDictionary<string, object> _propiedades;

        internal ManagementBaseObject(IDictionary<string, object> propiedades)
        {
            _propiedades = propiedades;
        }

        public object this[string propertyName]
        {
            // A name outside IPEnabled and MACAddress throws KeyNotFoundException here; the WMI
            // class has many more properties and throws ManagementException for unknown ones.
            get { return _propiedades[propertyName]; }
        }
    }
}
