using System;
using System.Reflection;

namespace BELSAZO.Common.Types
{
	/// <summary>
	/// BaseComparableData에 대한 요약 설명입니다.
	/// </summary>
	public class BaseComparableData
	{
		public BaseComparableData()
		{
		}

		/// <summary>
		/// Only objects of exactly the same type match. Equality compares
		/// the hash of ToString, so different text with the same hash also counts as equal.
		/// </summary>
		public override bool Equals(object o)
		{
			if(o == null) return false;
			
			BaseComparableData p;
			if(o.GetType() == this.GetType())
				p = (BaseComparableData) o;
			else 
				return false;

			//.. 불확실함..
			if(this.GetHashCode () == p.GetHashCode())
				return true;

			
			
			return false;
		}

		/// <summary>
		/// Depends on ToString, so the hash changes whenever a public field or property changes.
		/// </summary>
		public override int GetHashCode()
		{
			return this.ToString().GetHashCode();
		}

		/// <summary>
		/// ToStringOfField:           
		/// </summary>
		public virtual string ToStringOfField() 
		{ 
			String strData = "";
			
			Type type = GetType(); 

			FieldInfo[] fieldInfos = type.GetFields();

			string strName;
			foreach(FieldInfo fieldInfo in fieldInfos)
			{
				strName = string.Format("{0}:{1}", 
					fieldInfo.Name,
					fieldInfo.GetValue(this));
				
				strData += strName;
			}

			return strData;
		} 

		/// <summary>
		/// ToStringOfProperty:  
		/// </summary>
		public virtual string ToStringOfProperty() 
		{ 
			String strData = "";

			Type type = GetType(); 

			PropertyInfo[] propertyInfos = type.GetProperties();

			string strName;
			foreach(PropertyInfo propertyInfo in propertyInfos)
			{
				// MemberType.GetType() is the type of the MemberTypes enum, which is always a
				// value type, so every public property is included.
				if (propertyInfo.MemberType.GetType().IsValueType ) 
				{
					strName = string.Format("{0}:{1}", 
						propertyInfo.Name,
						propertyInfo.GetValue(this, null));
				
					strData += strName;

				}
				
			}

			return strData;
		
		} 


		public override string ToString()
		{
			return ToStringOfField ()  + ToStringOfProperty();
			
		}
	}
}
