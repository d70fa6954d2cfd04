/*
 * Defines attributes that each hold one value (a bool, an int or a string) for a property or a
 * class, along with static helpers that read them back through reflection. CheckAttributeIsSet
 * matches an attribute by its exact runtime type. The two name-based readers match on the
 * attribute's simple class name and return its first constructor argument. GetClassAttributeValue
 * reads UpdRelCreateStep from the object's class and also finds it when it comes from a base
 * class.
 */
using System;
using System.Reflection;

namespace AlmeDex.OBVARIX.Database
{
    [AttributeUsage(AttributeTargets.Property, AllowMultiple =false)]
    public class IsSetNewValue : Attribute
    {
        private bool _value;
        public bool Value 
        {
            get => _value;
            set => _value = value; 
        }
        public IsSetNewValue(bool value) 
        {
            _value = value;
        }
    }
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class UpdRelStep : Attribute
    {
        private int _value;
        public int Value
        {
            get => _value;
            set => _value = value;
        }
        public UpdRelStep(int value)
        {
            _value = value;
        }
    }

    [AttributeUsage(AttributeTargets.Class, AllowMultiple =false)]
    public class UpdRelCreateStep : Attribute
    {
        private int _value;
        public int Value
        {
            get => _value;
            set => _value = value;
        }
        public UpdRelCreateStep(int value)
        {
            _value = value;
        }
    }

    [AttributeUsage(AttributeTargets.Class, AllowMultiple = false)]
    public class TableName : Attribute
    {
        private string _value;
        public string Value
        {
            get => _value;
            set => _value = value;
        }
        public TableName(string value)
        {
            _value = value;
        }
    }

    [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
    public class IsForceDefaultDT : Attribute
    {
    }

    public class AttribUtils
    {
        /// <summary>
        /// The types are compared for equality, so an attribute that derives from attributeType
        /// does not count as a match.
        /// </summary>
        public static bool CheckAttributeIsSet(PropertyInfo prop, Type attributeType)
        {
            foreach (var attr in Attribute.GetCustomAttributes(prop))
            {
                if (attr.GetType() == attributeType)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Walks every property of the table and keeps overwriting retObj, so when several
        /// properties carry attribName, the value from the last one wins. Returns null when no
        /// property matches or when the matching attribute has no constructor argument. attribName
        /// is the simple class name, such as "TableName", not the full name.
        /// </summary>
        public static object GetAttributesValue(DBTableObj tlb, string attribName) 
        {
            object retObj = null;
            foreach (var item in tlb.TablePropertyInfo)
            {
                var attibuteData = item.CustomAttributes;
                foreach (var attr in attibuteData)
                {
                    if (attr.AttributeType.Name == attribName)
                    {
                        if(attr.ConstructorArguments.Count > 0)
                        {
                            retObj = attr.ConstructorArguments[0].Value;
                        }
                    }
                }
            }
            return retObj;
        }
        /// <summary>
        /// Only the first constructor argument is read. A value given as a named argument in the
        /// attribute usage is ignored. If the attribute appears more than once, the last match
        /// wins.
        /// </summary>
        public static object GetAttributeValue(PropertyInfo prop, string attribName)
        {
            object retObj = null;
            var attibuteData = prop.CustomAttributes;
            foreach (var attr in attibuteData)
            {
                if (attr.AttributeType.Name == attribName)
                {
                    if (attr.ConstructorArguments.Count > 0)
                    {
                        retObj = attr.ConstructorArguments[0].Value;
                    }
                }
            }

            return retObj;
        }
        /// <summary>
        /// Returns the boxed int Value of the first UpdRelCreateStep found, or null when the class
        /// has none.
        /// </summary>
        public static object GetClassAttributeValue(DBTableObj classe)
        {
            UpdRelCreateStep attribute;
            foreach (object attr in classe.GetType().GetCustomAttributes(typeof(UpdRelCreateStep), true))
            {
                attribute = (UpdRelCreateStep)attr;
                if (attribute != null)
                {
                    return attribute.Value;
                }
            }
            return null;
        }
    }
}
