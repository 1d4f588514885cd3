/*
 * Vector is a mutable three-double value used as a point, rotation or size, with component-wise
 * arithmetic, rotations in degrees, and length helpers. Its stored form is invariant "X|Y|Z" text:
 * ToString writes it, FromString reads it, and both the nested Converter and the IConvertible
 * members go through that pair. Operators and Clone return new instances, while Set, the Rotate
 * methods, SetLength and Normalize change the vector in place.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// A point, rotation or size in design space. Stored as text "X|Y|Z" (e.g. "0|0|0.01"), the
	/// form FromString reads and templates use.
	/// </summary>
	[TypeConverter(typeof(Vector.Converter))]
	public class Vector : IConvertible
	{
		/// <summary>
		/// All three components start at 0 when the parameterless constructor is used.
		/// </summary>
		private double m_x, m_y, m_z;

		public Vector()
		{
		}

		public Vector(double x, double y, double z)
		{
			Set(x, y, z);
		}

		/// <summary>
		/// A new (0, 0, 0) on each call, so changing one never changes another.
		/// </summary>
		public static Vector Empty { get { return new Vector(); } }

		public static Vector One { get { return new Vector(1, 1, 1); } }

		public double X { get { return m_x; } set { m_x = value; } }

		public double Y { get { return m_y; } set { m_y = value; } }

		public double Z { get { return m_z; } set { m_z = value; } }

		public void Set(double x, double y, double z)
		{
			m_x = x;
			m_y = y;
			m_z = z;
		}

		/// <summary>
		/// Each operator builds a new Vector and leaves its operands unchanged, so a null operand
		/// throws NullReferenceException.
		/// </summary>
		public static Vector operator +(Vector a, Vector b) { return new Vector(a.X + b.X, a.Y + b.Y, a.Z + b.Z); }
		public static Vector operator -(Vector a, Vector b) { return new Vector(a.X - b.X, a.Y - b.Y, a.Z - b.Z); }
		public static Vector operator -(Vector a) { return new Vector(-a.X, -a.Y, -a.Z); }
		public static Vector operator *(Vector a, double d) { return new Vector(a.X * d, a.Y * d, a.Z * d); }
		public static Vector operator *(double d, Vector a) { return a * d; }
		/// <summary>
		/// This is a component-wise product, not a dot or cross product: (1,2,3)*(2,2,2) gives
		/// (2,4,6).
		/// </summary>
		public static Vector operator *(Vector a, Vector b) { return new Vector(a.X * b.X, a.Y * b.Y, a.Z * b.Z); }
		public static Vector operator /(Vector a, double d) { return new Vector(a.X / d, a.Y / d, a.Z / d); }
		/// <summary>
		/// Both &lt; and &gt; need all three components to agree, so for (1,5,0) and (2,3,1) each
		/// comparison returns false.
		/// </summary>
		public static bool operator <(Vector a, Vector b) { return a.X < b.X && a.Y < b.Y && a.Z < b.Z; }
		public static bool operator >(Vector a, Vector b) { return a.X > b.X && a.Y > b.Y && a.Z > b.Z; }
		/// <summary>
		/// Two null references are equal, a single null is unequal, and components are compared as
		/// exact doubles with no tolerance.
		/// </summary>
		public static bool operator ==(Vector a, Vector b) { return ReferenceEquals(a, b) || (!ReferenceEquals(a, null) && !ReferenceEquals(b, null) && a.X == b.X && a.Y == b.Y && a.Z == b.Z); }
		public static bool operator !=(Vector a, Vector b) { return !(a == b); }
		public override bool Equals(object obj) { return this == (obj as Vector); }
		public override int GetHashCode() { return X.GetHashCode() ^ Y.GetHashCode() ^ Z.GetHashCode(); }
		/// <summary>
		/// A double converts implicitly to a uniform vector, so v + 1 adds (1,1,1).
		/// </summary>
		public static implicit operator Vector(double d) { return new Vector(d, d, d); }
		public Vector(double d) : this(d, d, d) { }
		public Vector(Vector v) : this(v.X, v.Y, v.Z) { }
		public double LengthSQ { get { return X * X + Y * Y + Z * Z; } }
		/// <summary>
		/// Rotates about centre c by shifting to the origin, rotating, then shifting back; the
		/// third axis is not changed.
		/// </summary>
		public void RotateXYBy(double a, Vector c) { X -= c.X; Y -= c.Y; RotateXYBy(a); X += c.X; Y += c.Y; }
		public void RotateYZBy(double a, Vector c) { Y -= c.Y; Z -= c.Z; RotateYZBy(a); Y += c.Y; Z += c.Z; }
		public void RotateXZBy(double a, Vector c) { X -= c.X; Z -= c.Z; RotateXZBy(a); X += c.X; Z += c.Z; }
		public double Length { get { return Math.Sqrt(X * X + Y * Y + Z * Z); } }
		/// <summary>
		/// A zero-length vector is left as it is, so Normalize on (0,0,0) still gives (0,0,0).
		/// </summary>
		public void SetLength(double l) { double c = Length; if (c > 0) { X *= l / c; Y *= l / c; Z *= l / c; } }
		public void Normalize() { SetLength(1); }
		/// <summary>
		/// Degrees from Atan2(Y,X), in the range -180 to 180; (0,1,z) gives 90 whatever z is.
		/// </summary>
		public double HorizontalAngle { get { return Math.Atan2(Y, X) * 180 / Math.PI; } }
		public Vector HorizontalAngle2 { get { return new Vector(0, 0, HorizontalAngle); } }
		/// <summary>
		/// Counter-clockwise rotation by a degrees. The old values are copied first so the new Y
		/// uses the old X; (1,0) turned by 90 gives about (0,1).
		/// </summary>
		public void RotateXYBy(double a) { double r = a * Math.PI / 180, x = X, y = Y; X = x * Math.Cos(r) - y * Math.Sin(r); Y = x * Math.Sin(r) + y * Math.Cos(r); }
		public void RotateYZBy(double a) { double r = a * Math.PI / 180, y = Y, z = Z; Y = y * Math.Cos(r) - z * Math.Sin(r); Z = y * Math.Sin(r) + z * Math.Cos(r); }
		public void RotateXZBy(double a) { double r = a * Math.PI / 180, x = X, z = Z; X = x * Math.Cos(r) - z * Math.Sin(r); Z = x * Math.Sin(r) + z * Math.Cos(r); }
		public Vector GetChangeVector(Vector v) { return v - this; }
		public Vector Clone()
		{
			return new Vector(m_x, m_y, m_z);
		}

		/// <summary>
		/// Reads "X|Y|Z" (commas are accepted as separators too).
		/// </summary>
		public void FromString(string value)
		{
			// Both '|' and ',' split the text, so "1,5|2|3" gives four parts and throws. Numbers
			// must use '.' because parsing uses the invariant culture.
			string[] parts = value.Split('|', ',');
			if (parts.Length != 3)
				throw new FormatException("Vector value '" + value + "' is not X|Y|Z.");
			Set(double.Parse(parts[0], CultureInfo.InvariantCulture), double.Parse(parts[1], CultureInfo.InvariantCulture), double.Parse(parts[2], CultureInfo.InvariantCulture));
		}

		public override string ToString()
		{
			// The "R" format keeps full precision, so FromString restores exactly the same
			// doubles.
			return string.Format(CultureInfo.InvariantCulture, "{0:R}|{1:R}|{2:R}", m_x, m_y, m_z);
		}

		/// <summary>
		/// Uses the current culture and two decimal places, so unlike ToString its text does not
		/// read back exactly; XY leaves out Z.
		/// </summary>
		public string GetFormattedString(VectorFormatType format)
		{
			switch (format)
			{
				case VectorFormatType.CommaDigits2:
					return string.Format(CultureInfo.CurrentCulture, "{0:0.00}, {1:0.00}, {2:0.00}", m_x, m_y, m_z);
				case VectorFormatType.XY:
					return string.Format(CultureInfo.CurrentCulture, "{0:0.00}, {1:0.00}", m_x, m_y);
				default:
					return string.Format(CultureInfo.CurrentCulture, "{0:0.00} | {1:0.00} | {2:0.00}", m_x, m_y, m_z);
			}
		}

		/// <summary>
		/// Reads the stored text back into a Vector.
		/// </summary>
		public class Converter : TypeConverter
		{
			public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
			{
				return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
			}

			public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
			{
				// Any value that is not a string goes to the base TypeConverter.
				if (!(value is string)) return base.ConvertFrom(context, culture, value);
				Vector result = new Vector();
				result.FromString((string)value);
				return result;
			}
		}

		#region IConvertible (the stored text)
		/// <summary>
		/// Only conversion to string succeeds, through ToString or ToType(typeof(string)); every
		/// other target throws InvalidCastException.
		/// </summary>
		TypeCode IConvertible.GetTypeCode() { return TypeCode.Object; }
		string IConvertible.ToString(IFormatProvider provider) { return ToString(); }
		object IConvertible.ToType(Type conversionType, IFormatProvider provider) { if (conversionType == typeof(string)) return ToString(); throw new InvalidCastException(); }
		bool IConvertible.ToBoolean(IFormatProvider provider) { throw new InvalidCastException(); }
		byte IConvertible.ToByte(IFormatProvider provider) { throw new InvalidCastException(); }
		char IConvertible.ToChar(IFormatProvider provider) { throw new InvalidCastException(); }
		DateTime IConvertible.ToDateTime(IFormatProvider provider) { throw new InvalidCastException(); }
		decimal IConvertible.ToDecimal(IFormatProvider provider) { throw new InvalidCastException(); }
		double IConvertible.ToDouble(IFormatProvider provider) { throw new InvalidCastException(); }
		short IConvertible.ToInt16(IFormatProvider provider) { throw new InvalidCastException(); }
		int IConvertible.ToInt32(IFormatProvider provider) { throw new InvalidCastException(); }
		long IConvertible.ToInt64(IFormatProvider provider) { throw new InvalidCastException(); }
		sbyte IConvertible.ToSByte(IFormatProvider provider) { throw new InvalidCastException(); }
		float IConvertible.ToSingle(IFormatProvider provider) { throw new InvalidCastException(); }
		ushort IConvertible.ToUInt16(IFormatProvider provider) { throw new InvalidCastException(); }
		uint IConvertible.ToUInt32(IFormatProvider provider) { throw new InvalidCastException(); }
		ulong IConvertible.ToUInt64(IFormatProvider provider) { throw new InvalidCastException(); }
		#endregion
	}
}
