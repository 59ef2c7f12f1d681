/*
 * Writes a dictionary as XML for the access log: one element named by the caller, with an arg
 * element per entry whose key and val children carry a type attribute. Common value types are
 * written as text. Any other object gets its runtime type name, and settings in
 * QBParameter.Globals decide whether it is serialized with BinaryFormatter and whether its Base64
 * bytes are written. QBDeserializer reads this format back.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Runtime.Serialization.Formatters.Binary;

namespace Util
{
	public class QBSerializer
	{
		public const bool DefaultSerializerSerializeObject = true;
		public const bool DefaultSerializerOutputObject = false;

		private XmlTextWriter writer;

		public QBSerializer(XmlTextWriter writer)
		{
			this.writer = writer;
		}

		public void WriteDictAs(string tag, IDictionary<object, object> d)
		{
			writer.WriteStartElement(tag);
			foreach (object key in d.Keys)
			{
				// Null keys are skipped here and WriteArg also skips null values, so such entries
				// leave nothing in the output.
				if (key != null) 
				{
					WriteArg(key, d[key]);
				}
			}
			writer.WriteEndElement();
		}

		private void WriteArg(object key, object value)
		{
			if (key != null && value != null)
			{
				writer.WriteStartElement("arg");
				WriteObjectAs("key", key);
				WriteObjectAs("val", value);
				writer.WriteEndElement();
			}
		}

		private void WriteObjectAs(string tag, object obj)
		{
			writer.WriteStartElement(tag);
			if (obj is string) 
			{
				writer.WriteAttributeString("type", "string");
				writer.WriteString((string)obj);
			}
			else if (obj is int) 
			{
				writer.WriteAttributeString("type", "int");
				writer.WriteString(obj.ToString());
			}
			else if (obj is long)
			{
				writer.WriteAttributeString("type", "long");
				writer.WriteString(obj.ToString());
			}
			else if (obj is bool)
			{
				writer.WriteAttributeString("type", "bool");
				writer.WriteString(obj.ToString());
			}
			else if (obj is decimal)
			{
				writer.WriteAttributeString("type", "decimal");
				writer.WriteString(obj.ToString());
			}
			else if (obj is double)
			{
				writer.WriteAttributeString("type", "double");
				writer.WriteString(obj.ToString());
			}
			else if (obj is float)
			{
				writer.WriteAttributeString("type", "float");
				writer.WriteString(obj.ToString());
			}
			else if (obj is short)
			{
				writer.WriteAttributeString("type", "short");
				writer.WriteString(obj.ToString());
			}
			else if (obj is char)
			{
				// A char is written as its one-character text, which QBDeserializer reads back by
				// taking the first character.
				writer.WriteAttributeString("type", "char");
				writer.WriteString(obj.ToString());
			}
			else if (obj is ushort)
			{
				writer.WriteAttributeString("type", "ushort");
				writer.WriteString(obj.ToString());
			}
			else if (obj is uint)
			{
				writer.WriteAttributeString("type", "uint");
				writer.WriteString(obj.ToString());
			}
			else if (obj is ulong)
			{
				writer.WriteAttributeString("type", "ulong");
				writer.WriteString(obj.ToString());
			}
			else if (obj is byte)
			{
				writer.WriteAttributeString("type", "byte");
				writer.WriteString(obj.ToString());
			}
			else if (obj is sbyte)
			{
				writer.WriteAttributeString("type", "sbyte");
				writer.WriteString(obj.ToString());
			}
			else 
			{
				// By default the object is serialized only to measure it: size and elapsed
				// milliseconds are recorded, but the Base64 body is written only when
				// Serializer.OutputObject is true, which defaults to false. Both attributes go
				// before the body because an XML writer accepts no attributes after content.
				writer.WriteAttributeString("type", obj.GetType().ToString());
				byte[] buf = null;
				if (QBParameter.Globals.GetBool("Serializer.SerializeObject", DefaultSerializerSerializeObject))
				{
					DateTime st = DateTime.Now;
					buf = SerializeObject(obj);
					TimeSpan ts = DateTime.Now - st;
					if (buf != null) 
					{
						writer.WriteAttributeString("size", buf.Length.ToString());
					}
					writer.WriteAttributeString("time", ts.TotalMilliseconds.ToString());
				}
				if (buf != null && buf.Length > 0 && QBParameter.Globals.GetBool("Serializer.OutputObject", DefaultSerializerOutputObject))
				{
					writer.WriteBase64(buf, 0, buf.Length);
				}
			}
			writer.WriteEndElement();
		}

		/// <summary>
		/// Returns null instead of throwing when the object can't be serialized, e.g. a type
		/// without the Serializable attribute, after logging the error to ForDebug.
		/// </summary>
		public byte[] SerializeObject(object obj)
		{
			try 
			{
				MemoryStream ms = new MemoryStream();
				BinaryFormatter binaryFormatter = new BinaryFormatter(); 
				binaryFormatter.Serialize(ms, obj); 
				return ms.ToArray();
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
