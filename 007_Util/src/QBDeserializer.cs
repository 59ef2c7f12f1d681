/*
 * Reads back the dictionary XML that QBSerializer writes: an element named by the caller holding
 * arg elements, each with a key and a val child whose type attribute picks how the text is parsed.
 * ReadDict finds that element, ReadArg consumes one arg per call, and ReadObject converts one key
 * or value. All three advance the same reader, so they must run in this nested order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Runtime.Serialization.Formatters.Binary;

namespace Util 
{
	public class QBDeserializer 
	{
		private XmlTextReader reader;

		public QBDeserializer(XmlTextReader reader)
		{
			this.reader = reader;
		}

		/// <summary>
		/// Skips forward to the first element named tag; returns null if the input ends first, and
		/// an empty dictionary for a self-closing element.
		/// </summary>
		public Dictionary<object, object> ReadDict(string tag)
		{
			Dictionary<object, object> ans = new Dictionary<object, object>();
			do 
			{
				if (!reader.Read()) 
				{
					return null;
				}
			} while (reader.NodeType != XmlNodeType.Element || !reader.Name.Equals(tag));
			if (!reader.IsEmptyElement)
			{
				while (ReadArg(tag, ans)) 
				{}
			}
			return ans;
		}

		/// <summary>
		/// Returns true after one arg so the caller keeps looping, and false at the closing tag or
		/// end of input. A pair whose key or value came back null is dropped, and a repeated key
		/// keeps the later value.
		/// </summary>
		private bool ReadArg(string tag, Dictionary<object, object> ans)
		{
			do 
			{
				if (!reader.Read()) 
				{
					return false;
				}
				if (reader.NodeType == XmlNodeType.Element && reader.Name.Equals("arg"))
				{
					object key = ReadObject("key");
					object val = ReadObject("val");
					if (key != null && val != null)
					{
						ans[key] = val;
					}
					return true;
				}
			} while (reader.NodeType != XmlNodeType.EndElement || !reader.Name.Equals(tag));
			return false;
		}

		private object ReadObject(string tag)
		{
			do 
			{
				if (!reader.Read()) 
				{
					return null;
				}
			} while (reader.NodeType != XmlNodeType.Element || !reader.Name.Equals(tag));
			object ans = null;
			string type = reader.GetAttribute("type");
			if (type.Equals("string"))
			{
				ans = reader.ReadElementContentAsString();
			}
			else if (type.Equals("int"))
			{
				ans = reader.ReadElementContentAsInt();
			}
			else if (type.Equals("long"))
			{
				ans = reader.ReadElementContentAsLong();
			}
			else if (type.Equals("bool"))
			{
				ans = reader.ReadElementContentAsBoolean();
			}
			else if (type.Equals("decimal"))
			{
				ans = reader.ReadElementContentAsDecimal();
			}
			else if (type.Equals("double"))
			{
				ans = reader.ReadElementContentAsDouble();
			}
			else if (type.Equals("float"))
			{
				ans = reader.ReadElementContentAsFloat();
			}
			else if (type.Equals("short"))
			{
				ans = (short)reader.ReadElementContentAsInt();
			}
			else if (type.Equals("char"))
			{
				string s = reader.ReadElementContentAsString();
				ans = s[0];
			}
			else if (type.Equals("ushort"))
			{
				ans = (ushort)reader.ReadElementContentAsInt();
			}
			else if (type.Equals("uint"))
			{
				ans = (uint)reader.ReadElementContentAsLong();
			}
			else if (type.Equals("ulong"))
			{
				// uint is read through long and ulong through decimal, so values above the int or
				// long range still parse.
				ans = (ulong)reader.ReadElementContentAsDecimal();
			}
			else if (type.Equals("byte"))
			{
				ans = (byte)reader.ReadElementContentAsInt();
			}
			else if (type.Equals("sbyte"))
			{
				ans = (sbyte)reader.ReadElementContentAsInt();
			}
			else 
			{
				// Other type names are read as Base64 and passed to BinaryFormatter. An empty body
				// gives null, so ReadArg drops the pair; QBSerializer writes such a body only when
				// Serializer.OutputObject is true.
				string buffer = reader.ReadElementContentAsString();
				if (buffer != null && ! buffer.Equals("")) 
				{
					byte[] ar = Convert.FromBase64String(buffer);
					if (ar != null && ar.Length > 0)
					{
						ans = DeserializeObject(ar);
					}
				}
			}
			return ans;
		}

		public object DeserializeObject(byte[] ba) 
		{
			try 
			{
				MemoryStream ms = new MemoryStream(ba);
				BinaryFormatter binaryFormatter = new BinaryFormatter(); 
				return binaryFormatter.Deserialize(ms);
			} 
			catch (Exception e)
			{
				Logger.ForDebug.Write(LogLevel.Error, this, e.ToString());
				Logger.ForDebug.Write(LogLevel.Error, this, e.StackTrace);
				return null;
			}
		}
	}

}
