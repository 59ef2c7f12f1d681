/*
 * Holds settings in a dictionary and loads and saves them in a flat params XML format. Typed
 * getters convert stored values through their string form and return the caller's default when a
 * key is absent. Globals is the shared instance that Logger and QBSerializer read their options
 * from. Array getters read numbered keys and fall back to the whole default if any of them is
 * missing.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace Util
{
	public class QBParameter : Dictionary<object, object>, IParameterObject
	{
		public static QBParameter Globals = new QBParameter();

		public string GetString(string key, string defaultValue)
		{
			if (ContainsKey(key))
			{
				return this[key].ToString();
			}
			else
			{
				return defaultValue;
			}
		}

		/// <summary>
		/// A present but unparsable value throws a FormatException from Int32.Parse rather than
		/// returning the default; GetDouble and GetBool behave the same way.
		/// </summary>
		public int GetInt(string key, int defaultValue)
		{
			if (ContainsKey(key))
			{
				return Int32.Parse(this[key].ToString());
			}
			else
			{
				return defaultValue;
			}
		}

		public double GetDouble(string key, double defaultValue)
		{
			if (ContainsKey(key))
			{
				return Double.Parse(this[key].ToString());
			}
			else
			{
				return defaultValue;
			}
		}

		public bool GetBool(string key, bool defaultValue)
		{
			if (ContainsKey(key))
			{
				return Boolean.Parse(this[key].ToString());
			}
			else
			{
				return defaultValue;
			}
		}

		public object GetObject(string key, object defaultValue)
		{
			if (ContainsKey(key))
			{
				return this[key];
			}
			else
			{
				return defaultValue;
			}
		}

		/// <summary>
		/// Reads key.0 through key.(count-1): for key Ports and count 3 it needs Ports.0, Ports.1
		/// and Ports.2. If any one is missing the whole default is returned, never a partial array,
		/// and count 0 returns an empty array. The other array getters follow the same rule.
		/// </summary>
		public string[] GetStringArray(string key, int count, string[] defaultValue)
		{
			bool valid = true;
			string[] ret = new string[count];
			for (int i = 0; i < ret.Length; i++)
			{
				if (ContainsKey(key + "." + i))
				{
					ret[i] = this[key + "." + i].ToString();
				}
				else
				{
					valid = false;
				}
			}
			if (valid)
			{
				return ret;
			}
			return defaultValue;
		}

		public int[] GetIntArray(string key, int count, int[] defaultValue)
		{
			bool valid = true;
			int[] ret = new int[count];
			for (int i = 0; i < ret.Length; i++)
			{
				if (ContainsKey(key + "." + i))
				{
					ret[i] = Int32.Parse(this[key + "." + i].ToString());
				}
				else
				{
					valid = false;
				}
			}
			if (valid)
			{
				return ret;
			}
			return defaultValue;
		}

		public double[] GetDoubleArray(string key, int count, double[] defaultValue)
		{
			bool valid = true;
			double[] ret = new double[count];
			for (int i = 0; i < ret.Length; i++)
			{
				if (ContainsKey(key + "." + i))
				{
					ret[i] = Double.Parse(this[key + "." + i].ToString());
				}
				else
				{
					valid = false;
				}
			}
			if (valid)
			{
				return ret;
			}
			return defaultValue;
		}

		public bool[] GetBoolArray(string key, int count, bool[] defaultValue)
		{
			bool valid = true;
			bool[] ret = new bool[count];
			for (int i = 0; i < ret.Length; i++)
			{
				if (ContainsKey(key + "." + i))
				{
					ret[i] = Boolean.Parse(this[key + "." + i].ToString());
				}
				else
				{
					valid = false;
				}
			}
			if (valid)
			{
				return ret;
			}
			return defaultValue;
		}

		public object[] GetObjectArray(string key, int count, object[] defaultValue)
		{
			bool valid = true;
			object[] ret = new object[count];
			for (int i = 0; i < ret.Length; i++)
			{
				if (ContainsKey(key + "." + i))
				{
					ret[i] = this[key + "." + i];
				}
				else
				{
					valid = false;
				}
			}
			if (valid)
			{
				return ret;
			}
			return defaultValue;
		}

		public void ReadXmlFromString(string xmlstr)
		{
			XmlTextReader reader = new XmlTextReader(new System.IO.StringReader(xmlstr));
			ReadXml(reader);
			reader.Close();
		}

		public void ReadXmlFromFile(string path) 
		{
			path = System.IO.Path.GetFullPath(path);
			XmlTextReader reader = new XmlTextReader(path);
			ReadXml(reader);
			reader.Close();
		}

		/// <summary>
		/// Reads every param element, taking its name and type attributes and its text. Text of
		/// type int, double or bool is parsed, and any other type is stored as the string. Add
		/// throws ArgumentException for a name already present, including one loaded earlier from
		/// another source.
		/// </summary>
		public void ReadXml(XmlTextReader reader) 
		{
			reader.WhitespaceHandling = WhitespaceHandling.None;
			try 
			{
				reader.MoveToContent();
			} 
			catch{}
			while (reader.Read())
			{
				if (!reader.IsStartElement("param"))
				{
					continue;
				}
				string name = reader.GetAttribute("name");
				string type = reader.GetAttribute("type");
				string valueString = reader.ReadString();
				object value = valueString;
				if (type.Equals("int"))
				{
					value = Int32.Parse(valueString);
				}
				else if (type.Equals("double"))
				{
					value = Double.Parse(valueString);
				}
				else if (type.Equals("bool"))
				{
					value = Boolean.Parse(valueString);
				}
				this.Add(name, value);
			}

		}

		/// <summary>
		/// This XmlTextWriter constructor creates the file, or overwrites an existing one, in
		/// UTF-8.
		/// </summary>
		public void WriteXmlToFile(string path) {
			XmlTextWriter writer = new XmlTextWriter(path, System.Text.Encoding.UTF8);
			WriteXml(writer);
			writer.Close();
		}

		/// <summary>
		/// Writes only values stored as string, int, double or bool, the same type names ReadXml
		/// parses, so a saved file loads back with the same types. Values of any other type are
		/// left out.
		/// </summary>
		public void WriteXml(XmlTextWriter writer) 
		{
			writer.Formatting = Formatting.Indented;
			writer.WriteStartDocument(true); 
			writer.WriteStartElement("params");
			foreach (string key in this.Keys)
			{
				object val = this[key];
				string type = null;
				if (val is string)
				{
					type = "string";
				}
				else if (val is int)
				{
					type = "int";
				}
				else if (val is double)
				{
					type = "double";
				}
				else if (val is bool)
				{
					type = "bool";
				}
				if (type != null)
				{
					writer.WriteStartElement("param");
					writer.WriteAttributeString("name", key);
					writer.WriteAttributeString("type", type);
					writer.WriteString(this[key].ToString());
					writer.WriteEndElement();
				}
			}
			writer.WriteEndElement();
			writer.Flush();
		}
	}
}
