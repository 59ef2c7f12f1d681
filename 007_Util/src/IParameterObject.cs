/*
 * Declares a settings dictionary with typed getters that fall back to a caller's default,
 * fixed-count array getters, and XML load and save entry points. QBParameter implements it, and
 * its Globals instance is what the logging and serializer code query.
 */
using System.Xml;
using System.Collections.Generic;

namespace Util
{
	public interface IParameterObject : IDictionary<object, object>
	{
		string GetString(string key, string defaultValue);
		int GetInt(string key, int defaultValue);
		double GetDouble(string key, double defaultValue);
		bool GetBool(string key, bool defaultValue);
		object GetObject(string key, object defaultValue);
		string[] GetStringArray(string key, int count, string[] defaultValue);
		int[] GetIntArray(string key, int count, int[] defaultValue);
		double[] GetDoubleArray(string key, int count, double[] defaultValue);
		bool[] GetBoolArray(string key, int count, bool[] defaultValue);
		object[] GetObjectArray(string key, int count, object[] defaultValue);
		void ReadXmlFromString(string xmlstr);
		void ReadXmlFromFile(string path);
		void ReadXml(XmlTextReader reader);
		void WriteXmlToFile(string path);
		void WriteXml(XmlTextWriter writer);
	}
}
