namespace ELDENIA.Arena.Logic
{
    using System.Drawing;
    using ELDENIA.Arena3D.Design;

    /// <summary>
    /// This is just a container class. It doesn't have any methods.
    /// </summary>
    public struct Light
    {
        public Color ambientColor;
        public Color diffuseColor;
        public Color specularColor;
        public Vector positon;
        public double radius;

        public Light(Color ambientCol, Color diffuseCol, Color specularCol, Vector pos, double rad)
        {
            ambientColor = ambientCol;
            diffuseColor = diffuseCol;
            specularColor = specularCol;
            // pos is stored without Clone(), so this record keeps the caller's Vector instance.
            positon = pos;
            radius = rad;
        }
    }
}
