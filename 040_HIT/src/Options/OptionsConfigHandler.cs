/*
 * Reads a custom configuration section into a dictionary of option references keyed by name. Each
 * child node names an option, gives its type as a Type.GetType string and may carry a default
 * value. When a default exists, Setting.GetValue is asked for the stored "Option" entry, and both
 * results are passed to a generic OptionReference<T> built by reflection. Without a default, the
 * reference receives only the name.
 */
using HIT.Contract;
using HIT.Options.Properties;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Xml;
using SellaVia;

namespace HIT.Options
{
    class OptionsConfigHandler : IConfigurationSectionHandler
    {
        public OptionsConfigHandler()
        {
        }

        public object Create(object parent, object configContext, XmlNode section)
        {
            var optionReferences = new Dictionary<string, IOptionReference>();
            foreach (XmlNode node in section.ChildNodes)
            {
                // Comment nodes carry no attributes, so they are skipped before any attribute is
                // read.
                if (node.NodeType == XmlNodeType.Comment) continue;
                var name = string.Empty;
                // A missing Name attribute leaves the name as an empty string instead of failing.
                var nameAttribute = node.Attributes["Name"];
                if (nameAttribute != null) name = nameAttribute.Value;
                // The Type attribute is required. The string must be resolvable by Type.GetType,
                // which needs an assembly-qualified name for types outside the calling assembly
                // and mscorlib.
                var type = Type.GetType(node.Attributes["Type"].Value);
                var typeConverter = TypeDescriptor.GetConverter(type);
                IOptionReference reference = null;

                var valueAttribute = node.Attributes["Value"];
                if (valueAttribute != null && !string.IsNullOrEmpty(valueAttribute.Value))
                {
                    // Defaults are parsed with the invariant culture, so a double is written as
                    // 2.5 whatever the machine locale.
                    object defaultValue = typeConverter.ConvertFromString(null, CultureInfo.InvariantCulture, valueAttribute.Value);
                    object settingValue = null;

                    if (defaultValue is double)
                    {
                        // defaultValue goes to Setting.GetValue as its third argument. The result
                        // is turned into an invariant string and reparsed, so 2.5 round-trips
                        // through "2.5".
                        settingValue = double.Parse(Convert.ToString(Setting.GetValue("Option", name, defaultValue), CultureInfo.InvariantCulture), CultureInfo.InvariantCulture);
                    }
                    else if (defaultValue is Color)
                    {
                        // The stored user value (else the file's default) written as "a, r, g, b",
                        // for example "255, 0, 128, 255", is rebuilt directly. Other colour forms
                        // fall through to the converter.
                        var match = Regex.Match(Setting.GetValue("Option", name, valueAttribute.Value), @"(?<alpha>\d*), ?(?<R>\d*), ?(?<G>\d*), ?(?<B>\d*)");
                        if (match.Success)
                        {
                            var alpha = Convert.ToInt32(match.Groups["alpha"].Value);
                            var R = Convert.ToInt32(match.Groups["R"].Value);
                            var G = Convert.ToInt32(match.Groups["G"].Value);
                            var B = Convert.ToInt32(match.Groups["B"].Value);
                            settingValue = Color.FromArgb(alpha, R, G, B);
                        }
                        else
                        {
                            // When there is no a, r, g, b match, the setting is read again with an
                            // empty third argument. An empty result keeps the parsed file default;
                            // anything else, such as a named colour, goes through the converter.
                            var colorInString = Setting.GetValue("Option", name, string.Empty).ToString();
                            settingValue = colorInString.Length == 0
                                ? defaultValue
                                : typeConverter.ConvertFromString(null, CultureInfo.InvariantCulture, colorInString);
                        }
                    }
                    else
                    {
                        // All other types round-trip through an invariant string and the type's
                        // converter, with defaultValue passed as the third argument.
                        settingValue = typeConverter.ConvertFromString(null, CultureInfo.InvariantCulture,
                            Convert.ToString(Setting.GetValue("Option", name, defaultValue), CultureInfo.InvariantCulture));
                    }

                    reference = createGenericReference(type, name, settingValue, defaultValue);
                }
                else
                {
                    reference = createGenericReference(type, name);
                }

                // Add throws on a duplicate key, so two nodes sharing a Name, including two with
                // no Name, make the whole section fail to load.
                if(reference != null) optionReferences.Add(reference.Name, reference);
            }
            return optionReferences;
        }

        /// <summary>
        /// Both overloads build OptionReference&lt;T&gt; for the node's type by reflection. The
        /// argument arrays must match a constructor taking either (name) or (name, value,
        /// defaultValue); otherwise CreateInstance throws MissingMethodException.
        /// </summary>
        private IOptionReference createGenericReference(Type type, string name)
        {
            return (IOptionReference)Activator.CreateInstance(typeof(OptionReference<>).MakeGenericType(type),
                new object[] { name });
        }

        private IOptionReference createGenericReference(Type type, string name, object value, object defaultValue)
        {
            return (IOptionReference)Activator.CreateInstance(typeof(OptionReference<>).MakeGenericType(type),
                new object[] { name, value, defaultValue });
        }
    }
}
