/*
 * Pairs a device with a name and defines ordinal value equality over both, which != and both
 * Equals overloads reach through the == operator. The hash concatenates the two strings, so a null
 * part hashes as empty.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class OutputDeviceSettings
    {
        public string Device {get; private set;}

		public string Name {get; private set;}

        /// <summary>
        /// Sets nothing explicitly; both strings keep their default of null.
        /// </summary>
        public OutputDeviceSettings()
        {
        }

        public OutputDeviceSettings( string device, string name)
        {
            Device = device;
            Name = name;
        }

        public OutputDeviceSettings( OutputDeviceSettings source )
            :this()
        {
            if(source != null)
            {
                Device = source.Device;
				Name = source.Name;
			}
        }

        /// <summary>
        /// Both strings must match ordinally; two null devices match, but null and empty do not.
        /// </summary>
        public static bool operator==( OutputDeviceSettings left, OutputDeviceSettings right )
        {
            return ReferenceEquals( left, right ) || 
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.Device, right.Device ) == 0) &&
                    (String.CompareOrdinal( left.Name, right.Name ) == 0)

                );
        }

        public static bool operator !=( OutputDeviceSettings left, OutputDeviceSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            OutputDeviceSettings device = obj as OutputDeviceSettings;
            return device != null &&
                   Equals( device );
        }

        public virtual bool Equals( OutputDeviceSettings device )
        {
            return this == device;
        }

        public override int GetHashCode()
        {
            return (Device + Name).GetHashCode();
        }
    }
}
