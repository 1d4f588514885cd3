using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Visualization.StreamConversions;

namespace ELDENIA.Arena.UI.Services.Visualization
{
    /// <summary>
    /// Вспомогательный класс, содержащий все необходимые параметры для выполнения операций в зторах
    /// </summary>
    public class SnapshotCommandParameters
    {
        /// <summary>
        /// Идентификатор 
        /// </summary>
        public string ID;
        /// <summary>
        /// Result for Action == SnapshotAction.Snapshot
        /// </summary>
        public System.Drawing.Bitmap Bitmap;
        /// <summary>
        /// Файл модели (input)
        /// </summary>
        public string FilePath;
        /// <summary>
        /// Файлы модели (input)
        /// </summary>
        public string[] FilePaths;
        /// <summary>
        /// Положение объекта
        /// </summary>
        public Vector Position;
        /// <summary>
        /// Ориентация объекта
        /// </summary>
        public Vector Rotation;        
        /// <summary>
        /// Размеры объекта
        /// </summary>
        public Vector Size;
        /// <summary>
        /// Первый выходной вектор
        /// </summary>
        public Vector ResultVector1;
        /// <summary>
        /// Второй выходной вектор
        /// </summary>
        public Vector ResultVector2;
        /// <summary>
        /// Выходной параметр типа bool
        /// </summary>
        public bool BoolResult;
        /// <summary>
        /// Ширина снимка (input)
        /// </summary>
        public int Width;
        /// <summary>
        /// Высота снимка (input)
        /// </summary>
        public int Height;        
        /// <summary>
        /// Выходной параметр типа int
        /// </summary>
        public int IntResult;
        /// <summary>
        /// Result for Action == SnapshotAction.Size || Action == SnapshotAction.Scale
        /// </summary>
        public double DoubleResult;
        /// <summary>
        /// Входной параметр типа double
        /// </summary>
        public double InputDouble;
        /// <summary>
        /// Входной параметр типа int
        /// </summary>
        public int InputInt;
        /// <summary>
        /// Result for Action == SnapshotAction.UnitType
        /// </summary>
        public UnitType UnitType;        
        /// <summary>
        /// позиция камеры
        /// </summary>
        public EnumSMCameraPosition CameraPosition;
        /// <summary>
        /// показать ли точку нулевой координаты
        /// </summary>
        public bool ShowReferenceCross;
        /// <summary>
        /// Цвет фона
        /// </summary>
        public Color Color;
        /// <summary>
        /// Выходной списочный параметр типа string
        /// </summary>
        public List<string> resultStringList;
        /// <summary>
        /// Входной параметр содержащий данные об объекте
        /// </summary>
        public CStreamObject InputStream;
        /// <summary>
        /// Входной параметр методa Multiaction
        /// </summary>
        public MultiactionParams MultiActionParams;
        /// <summary>
        /// Выходной параметр типа MultiactionResults
        /// </summary>
        public MultiactionResults MultiActionResults;
        /// <summary>
        /// Тип вызываемого метода
        /// </summary>
        public SnapshotAction Action { get; private set; }
        /// <summary>
        /// Объект callback для получения результата работы процесса
        /// </summary>
        private SnapshotCommandCallback m_CallBack;

        /// <summary>
        /// Инициализация экземпляра класса
        /// </summary>
        /// <param name="action">Действие</param>
        /// <param name="callBack">Объект callback</param>
        public SnapshotCommandParameters(SnapshotAction action, SnapshotCommandCallback callBack)
        {
            // Action is fixed at construction. The thread proc dispatches on it.
            Action = action;
            m_CallBack = callBack;
        }

        /// <summary>
        /// Выполнение метода callback
        /// </summary>
        public void CallBack()
        {
            // A null callback is allowed, so the synchronous paths can share this type without any
            // notification.
            if (m_CallBack != null)
            {
                m_CallBack(this);
            }
        }
    }
}
