/*
 * Keeps the client's settings in Settings/ClientParameters.txt under the application's base
 * folder. Every read parses the whole file into a dictionary. Every save reads the file, changes
 * entries and rewrites it whole, so lines stored by SaveParameter, and names this class doesn't
 * list, survive SaveCurrentValues. LoadDefaultValues copies the entries into Global's fields.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace DalvaNix
{
    /// <summary>
    /// The client's saved settings: one "Name=Value" line each, in a file in the client's own folder.
    /// </summary>
    static class ParameterHandler
    {
        private static readonly string SettingsFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings");
        private static readonly string SettingsFile = Path.Combine(SettingsFolder, "ClientParameters.txt");

        public static void CreateDefaultFolder()
        {
            Directory.CreateDirectory(SettingsFolder);
        }

        // Loads the saved settings into Global; a setting never saved keeps its default.
        public static void LoadDefaultValues()
        {
            // A stored value that int.Parse or bool.Parse rejects throws FormatException here.
            // Settings assigned before it stay set and those after it are not loaded. bool.Parse
            // accepts True or False in any case, as ToString writes them.
            Dictionary<string, string> p = ReadParameters();
            // Only ServerLocation and CommandPort have fixed defaults; every other setting falls
            // back to the value Global already holds, so a missing line leaves it unchanged.
            Global.ServerLocation = Value(p, "ServerLocation", "LOCALHOST");
            Global.CommandPort = int.Parse(Value(p, "CommandPort", "7700"));
            Global.ServerRegistered = bool.Parse(Value(p, "ServerRegistered", Global.ServerRegistered.ToString()));
            Global.ClientTimeout = int.Parse(Value(p, "ClientTimeout", Global.ClientTimeout.ToString()));
            Global.ClientTimeoutEnabled = bool.Parse(Value(p, "ClientTimeoutEnabled", Global.ClientTimeoutEnabled.ToString()));
            Global.ShowCardsInAdminTree = bool.Parse(Value(p, "ShowCardsInAdminTree", Global.ShowCardsInAdminTree.ToString()));
            Global.ShowCardsInCardholderTree = bool.Parse(Value(p, "ShowCardsInCardholderTree", Global.ShowCardsInCardholderTree.ToString()));
            Global.enableCardOrders = bool.Parse(Value(p, "EnableCardOrders", Global.enableCardOrders.ToString()));
            Global.EnableLegacy = bool.Parse(Value(p, "EnableLegacy", Global.EnableLegacy.ToString()));
            Global.LastLogin = Value(p, "LastLogin", Global.LastLogin);
            Global.PurgeIntervalDays = int.Parse(Value(p, "PurgeIntervalDays", Global.PurgeIntervalDays.ToString()));
        }

        public static void SaveCurrentValues()
        {
            // Reading first keeps the lines for names not set below.
            Dictionary<string, string> p = ReadParameters();
            p["ServerLocation"] = Global.ServerLocation;
            p["CommandPort"] = Global.CommandPort.ToString();
            p["ServerRegistered"] = Global.ServerRegistered.ToString();
            p["ClientTimeout"] = Global.ClientTimeout.ToString();
            p["ClientTimeoutEnabled"] = Global.ClientTimeoutEnabled.ToString();
            p["ShowCardsInAdminTree"] = Global.ShowCardsInAdminTree.ToString();
            p["ShowCardsInCardholderTree"] = Global.ShowCardsInCardholderTree.ToString();
            p["EnableCardOrders"] = Global.enableCardOrders.ToString();
            p["EnableLegacy"] = Global.EnableLegacy.ToString();
            p["LastLogin"] = Global.LastLogin;
            p["PurgeIntervalDays"] = Global.PurgeIntervalDays.ToString();
            WriteParameters(p);
        }

        public static void SaveParameter(string name, string value)
        {
            Dictionary<string, string> p = ReadParameters();
            p[name] = value;
            WriteParameters(p);
        }

        // A setting never saved throws KeyNotFoundException.
        public static string LoadParameter(string name)
        {
            return ReadParameters()[name];
        }

        private static string Value(Dictionary<string, string> p, string name, string defaultValue)
        {
            string value;
            return p.TryGetValue(name, out value) ? value : defaultValue;
        }

        private static Dictionary<string, string> ReadParameters()
        {
            Dictionary<string, string> p = new Dictionary<string, string>();
            // A missing file yields an empty dictionary, so every lookup falls back to its
            // default.
            if (File.Exists(SettingsFile))
            {
                foreach (string line in File.ReadAllLines(SettingsFile))
                {
                    // Splits at the first '=', so a value may hold '=': "A=b=c" gives name "A" and
                    // value "b=c". A line with no '=' (index -1) or one starting with it (index 0)
                    // is skipped. A repeated name keeps its last value, and nothing is trimmed, so
                    // "A = b" gives name "A ".
                    int equals = line.IndexOf('=');
                    if (equals > 0)
                    {
                        p[line.Substring(0, equals)] = line.Substring(equals + 1);
                    }
                }
            }
            return p;
        }

        private static void WriteParameters(Dictionary<string, string> p)
        {
            // The folder may not exist yet on the first save, and File.WriteAllLines doesn't
            // create it.
            CreateDefaultFolder();
            List<string> lines = new List<string>();
            foreach (KeyValuePair<string, string> item in p)
            {
                lines.Add(item.Key + "=" + item.Value);
            }
            // Overwrites the whole file with the dictionary's entries.
            File.WriteAllLines(SettingsFile, lines);
        }
    }
}
