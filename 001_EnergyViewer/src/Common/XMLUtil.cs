/*
 * Converts objects to and from XML text with XmlSerializer in UTF-8. Serialization writes no
 * namespace declarations and strips a leading UTF-8 byte order mark from the output.
 * Deserialization encodes the string back to UTF-8 bytes and reads them through a MemoryStream.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.IO;
using System.Xml;
namespace EnergyViewer.Common
{
    /// <summary>
    /// XMLデータシリアライズ/デシリアライズ操作専用関数
    /// </summary>
	public static class XMLUtil
	{
		/// <summary>
		/// Reads only the count bytes starting at index, so that range must hold a complete XML
		/// document of type T.
		/// </summary>
		public static T Deserialize<T>(byte[] buffer, int index, int count)
		{
			XmlSerializer xs = new XmlSerializer(typeof(T));			


			using (MemoryStream os = new MemoryStream(buffer, index, count))
			{
                return (T)xs.Deserialize(os);
			}
		}

		public static T DeserializeFromString<T>(string document) 
		{
            // No byte order mark is added here, so a string produced by SerializeToString can be
            // passed straight back in.
            byte [] buffer = StringToUTF8ByteArray(document);
			return Deserialize<T>(buffer, 0, buffer.Length);
		}

        //OBJECT->STRING シリアライズする
        public static string SerializeToString(object serializeobject, bool isIndented)
        {


            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // Registering an empty prefix and namespace stops the default xsi and xsd declarations
            // from appearing on the root element.
            ns.Add("", "");



            XmlSerializer xs = new XmlSerializer(serializeobject.GetType());
                            
            using (MemoryStream os = new MemoryStream())
            {
                // Encoding.UTF8 makes the writer emit the byte order mark EF BB BF at the start of
                // the stream.
                using (XmlTextWriter xtw = new XmlTextWriter(os, System.Text.Encoding.UTF8))
                {
                    xtw.Formatting = isIndented ? Formatting.Indented : Formatting.None;
 
                    xs.Serialize(xtw, serializeobject,ns);
        
                    //MemoryStreamを介してstringにして返します。
                    byte[] afterBuffer = os.ToArray();
                    //Byte Order Markのチェック
                    if ((afterBuffer.Length > 3) &&
                        (afterBuffer[0] == 0xEF) &&
                        (afterBuffer[1] == 0xBB) &&
                        (afterBuffer[2] == 0xBF))
                    {
                        // Skipping the first three bytes drops the byte order mark, so the
                        // returned string begins at the XML declaration.
                        return UTF8ByteArrayToString(afterBuffer, 3, afterBuffer.Length - 3);
                    }
                    return System.Text.Encoding.UTF8.GetString(afterBuffer);

                }
            }
        }


		//UTF8のバイト配列から文字列へ変換します。
		private static string UTF8ByteArrayToString(byte[] characters,int index,int count)
		{

			// Decodes only the given byte range as UTF-8.
			System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
			string constructedString = encoding.GetString(characters,index,count);
			return (constructedString);

		}

		private static string UTF8ByteArrayToString(byte[] characters)
		{

			System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
			string constructedString = encoding.GetString(characters);
			return (constructedString);

		}

		//文字列からUTF8のバイト配列に変換
		private static Byte[] StringToUTF8ByteArray(string inputString)
		{

			System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
			Byte[] characters = encoding.GetBytes(inputString);
			return (characters);

		}


	}
}
