/*
 * Wraps a Vector as a two-component value for property-grid editing: X and Y read and write
 * straight through to the wrapped vector, and the operators build new instances component by
 * component. GetChangeVector compares two instances and keeps only the components that changed.
 */
using ELDENIA.Arena3D.Design;
using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization {
    [TypeConverter(typeof(Vector2DConverter))]
    public class Vector2D {
        #region field
        /// <summary>
        /// Backing vector that X and Y read and write; ToVector returns this field, with whatever Z
        /// it was built with.
        /// </summary>
        private Vector _baseVector;
        #endregion

        #region constructor
        public Vector2D() {
            this._baseVector = Vector.Empty;
        }
        public Vector2D(Vector baseVector) {
            this._baseVector = baseVector;
        }
        /// <summary>
        /// Z is fixed at 0 here, so every result of the operators below carries Z 0.
        /// </summary>
        public Vector2D(Double x, Double y) {
            this._baseVector = new Vector(x, y, 0);
        }
        #endregion

        #region properties

        [TypeConverter(typeof(CustomDoubleConverter))]
        [CustomFormat("0.###")]
        [RefreshProperties(RefreshProperties.All)]
        public Double X {
            get { return this._baseVector.X; }
            set { this._baseVector.X = value; }
        }

        [TypeConverter(typeof(CustomDoubleConverter))]
        [CustomFormat("0.###")]
        [RefreshProperties(RefreshProperties.All)]
        public Double Y {
            get { return this._baseVector.Y; }
            set { this._baseVector.Y = value; }
        }

        #endregion

        #region methods
        public Vector ToVector() {
            return this._baseVector;
        }
        #endregion

        #region statics
        public static Vector2D Empty {
            get { return new Vector2D(); }
        }
        /// <summary>
        /// Starts from Empty and copies a component from newValue only where it differs from this
        /// one; e.g. this (1, 2) and newValue (1, 5) give Y 5 while X stays as in Empty.
        /// </summary>
        public Vector2D GetChangeVector(Vector2D newValue) {
            Vector2D changeVector = Vector2D.Empty;
            if (this.X != newValue.X) {
                changeVector.X = newValue.X;
            }
            if (this.Y != newValue.Y) {
                changeVector.Y = newValue.Y;
            }
            return changeVector;
        }
        public static Vector2D operator *(Vector2D first, Double other) {
            return new Vector2D(first.X * other, first.Y * other);
        }
        /// <summary>
        /// Component-wise product, not a dot product: (2, 3) * (4, 5) gives (8, 15).
        /// </summary>
        public static Vector2D operator *(Vector2D first, Vector2D other) {
            return new Vector2D(first.X * other.X, first.Y * other.Y);
        }
        public static Vector2D operator *(Double other, Vector2D first) {
            return new Vector2D(first.X * other, first.Y * other);
        }
        /// <summary>
        /// Division by zero follows Double rules and yields infinity or NaN rather than throwing.
        /// </summary>
        public static Vector2D operator /(Vector2D first, Double other) {
            return new Vector2D(first.X / other, first.Y / other);
        }
        public static Vector2D operator /(Vector2D first, Vector2D other) {
            return new Vector2D(first.X / other.X, first.Y / other.Y);
        }
        #endregion
    }
}
