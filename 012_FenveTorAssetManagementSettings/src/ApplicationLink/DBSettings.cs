/*
 * Holds a database connection string and a password with ordinal, case-sensitive value equality
 * over both; != and both Equals overloads delegate to ==. The hash uses only the connection string
 * and is 0 when it is null or empty. Settings that differ only in password therefore hash alike
 * but compare unequal.
 */
using System;

using FenveTor.InnoCielo.Meridian;
using System.Xml.XPath;

namespace FenveTor.AssetManagement.Settings.ApplicationLink
{
    public class DBSettings
    {
        public string ConnectionString { get; private set; }

        public string Password { get; private set; }

        public DBSettings()
        {
            ConnectionString = null;
            Password = null;
        }

        public DBSettings( string connectionString, string password )
        {
            ConnectionString = connectionString;
            Password = password;
        }

        /// <summary>
        /// Copying a null source leaves both values null.
        /// </summary>
        public DBSettings( DBSettings source )
            : this()
        {
            if(source != null)
            {
                ConnectionString = source.ConnectionString;
                Password = source.Password;
            }
        }

        /// <summary>
        /// Returns true for the same reference or both null; otherwise both values must match
        /// ordinally, with null matching only null.
        /// </summary>
        public static bool operator ==( DBSettings left, DBSettings right )
        {
            return  ReferenceEquals( left, right ) ||
                (
                    ((object)left != null && (object)right != null) &&
                    (String.CompareOrdinal( left.ConnectionString, right.ConnectionString ) == 0) &&
                    (String.CompareOrdinal( left.Password, right.Password ) == 0)
                );
        }

        public static bool operator !=( DBSettings left, DBSettings right )
        {
            return !(left == right);
        }

        public override bool Equals( Object obj )
        {
            DBSettings settings = obj as DBSettings;
            return settings != null &&
                   Equals( settings );
        }

        public virtual bool Equals( DBSettings settings )
        {
            return this == settings;
        }

        public override int GetHashCode()
        {
            return !(String.IsNullOrEmpty( ConnectionString )) ? ConnectionString.GetHashCode() : 0;
        }
    }
}
