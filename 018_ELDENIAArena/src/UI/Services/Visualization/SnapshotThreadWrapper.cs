using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Threading;
using System.Drawing;
using ELDENIA.ADK.UI;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Visualization.StreamConversions;

namespace ELDENIA.Arena.UI.Services.Visualization
{
    /// <summary>
    /// Класс, обеспечивающий функционирование зтора SnapshotThreadWrapper
    /// </summary>
    /// 
    /// <seealso cref="IDisposable"/>
    public class SnapshotThreadWrapper : IDisposable
    {
        /// <summary>
        /// Объект класса C3DSnapshotMaker
        /// </summary>
        protected C3DSnapshotMaker m_snapshotMaker;

        /// <summary>
        /// Поток для работы с C3DSnapshotMaker
        /// </summary>
        protected Thread m_snapshotMakerThread;

        /// <summary>
        /// флаг прерывания потока 
        /// </summary>
        protected bool bEndThread;

        /// <summary>
        /// Результат получаемый из потока
        /// </summary>
        protected System.Drawing.Bitmap m_bmp;

        /// <summary>
        /// сигнал начала выполнения операции
        /// </summary>
        protected EventWaitHandle m_waitHandle;

        /// <summary>
        /// синхронизация с вызвавшим потоком
        /// </summary>
        protected EventWaitHandle m_waitForReturnHandle;

        /// <summary>
        /// Параметры запроса:
        /// </summary>
        protected string path;

        /// <summary>
        /// Положение объекта
        /// </summary>
        protected Vector position;

        /// <summary>
        /// ориентация объекта
        /// </summary>
        protected Vector rotation;

        /// <summary>
        /// Размеры (объекта)
        /// </summary>
        protected Vector size;

        /// <summary>
        /// Размеры (снимка)
        /// </summary>
        protected int width, height;

        /// <summary>
        /// Выходной параметр типа int
        /// </summary>
        protected int intResult;

        /// <summary>
        /// Выходной параметр типа double
        /// </summary>
        protected double doubleResult;

        /// <summary>
        /// Входной параметр типа double
        /// </summary>
        protected double inputDouble;

        /// <summary>
        /// Входной параметр типа int
        /// </summary>
        protected int inputInt;

        /// <summary>
        /// Входной параметр типа bool
        /// </summary>
        protected bool showReferenceCross;

        /// <summary>
        /// тип вызываемого метода
        /// </summary>
        protected SnapshotAction m_currAction;
        /// <summary>
        /// Выходной списочный параметр типа string
        /// </summary>
        protected List<string> resultStringList;
        /// <summary>
        /// Входной параметр содержащий данные об объекте
        /// </summary>
        protected CStreamObject inputStream;
        /// <summary>
        /// Входной параметр методa Multiaction
        /// </summary>
        protected MultiactionParams multiActionParams;
        /// <summary>
        /// Выходной параметр типа MultiactionResults
        /// </summary>
        protected MultiactionResults multiActionResults;

        /// <summary>
        /// Serializes every request to the snapshot maker: the synchronous methods take it while
        /// they run, and each background thread holds it through its whole batch.
        /// </summary>
        private Object lockit = new Object();

        /// <summary>
        /// Создание нового потока, выполняющего работу над получением снимков
        /// </summary>
        public SnapshotThreadWrapper()
        {
            // One maker per wrapper, and every call on it goes through lockit, so the maker is
            // never used by two callers at once.
            m_snapshotMaker = new C3DSnapshotMaker();
            m_bmp = null;
            // AutoReset handles, created here but not waited on or signalled by any code in this
            // class.
            m_waitHandle = new EventWaitHandle(false, EventResetMode.AutoReset);
            m_waitForReturnHandle = new EventWaitHandle(false, EventResetMode.AutoReset);
            m_currAction = SnapshotAction.None;
            intResult = 0;
            resultStringList = null;
        }

        /// <summary>
        /// создание снимака объекта в указанном потоке
        /// </summary>
        /// <param name="resStream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <param name="position">Положение объекта</param>
        /// <param name="rotation">Ориентация объекта</param>
        /// <param name="width">Ширина снимку</param>
        /// <param name="height">ВЫсота снимка</param>
        /// <param name="animationFrame">Кадр, состояние модели в котором нужно отобразить.</param>
        /// <param name="scale"></param>
        /// <param name="camera"></param>
        /// <param name="backColor"></param>
        /// <param name="showCross"></param>        
        public Image GetMeshSnapshot(CStreamObject resStream, Vector position, Vector rotation, int width, int height, int animationFrame, double scale, EnumSMCameraPosition camera, Color backColor, bool showCross)
        {            
            // The caller is spun here instead of blocked, so the UI message loop keeps running. A
            // background thread that holds the lock blocks in Invoke until the UI thread pumps
            // messages, so a plain lock here could deadlock. Because DoEvents can re-enter, other
            // UI handlers may run while this call waits.
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }            
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.Snapshot, null);
                cmdParams.InputStream = resStream;                
                // Position and rotation are cloned so later changes to the caller's vectors do not
                // reach the request.
                cmdParams.Position = (Vector)position.Clone();
                cmdParams.Rotation = (Vector)rotation.Clone();
                cmdParams.Width = width;
                cmdParams.Height = height;
                cmdParams.InputInt = animationFrame;
                cmdParams.InputDouble = scale;
                cmdParams.CameraPosition = camera;
                cmdParams.Color = backColor;
                cmdParams.ShowReferenceCross = showCross;
                // Runs on the calling thread under the lock. It is not marshalled like the async
                // path, so it relies on the caller already being on the UI thread.
                SnapshotCommandSnapshot(cmdParams);
                // Stays null if the request has neither FilePath nor InputStream, because
                // SnapshotCommandSnapshot then does nothing.
                return cmdParams.Bitmap;                
            }
            finally
            {
                Monitor.Exit(lockit);
            }            
        }

        /// <summary>
        /// Создание изображения объекта в асинхронном режиме
        /// </summary>
        /// <param name="filePath">путь к файлу объекта</param>
        /// <param name="position">Положение объекта</param>
        /// <param name="rotation">Ориентация объекта</param>
        /// <param name="width">Ширина снимку</param>
        /// <param name="height">ВЫсота снимка</param>
        /// <param name="callback">объект callback</param>
        public void GetMeshSnapshotAsync(string filePath, Vector position, Vector rotation, int width, int height, SnapshotCommandCallback callback)
        {
            // The file path is also the ID, so the callback can tell which file a picture belongs
            // to.
            var cmdParams = new SnapshotCommandParameters(SnapshotAction.Snapshot, callback);
            cmdParams.ID = filePath;
            cmdParams.FilePath = filePath;
            
            cmdParams.Position = (Vector)position.Clone();
            cmdParams.Rotation = (Vector)rotation.Clone();
            cmdParams.Width = width;
            cmdParams.Height = height;
            cmdParams.InputInt = 0;
            cmdParams.InputDouble = 1;
            // Async snapshots always use frame 0, scale 1, the fbl camera, the preview back color
            // and no reference cross. Only the size and the model source vary.
            cmdParams.CameraPosition = EnumSMCameraPosition.fbl;
            cmdParams.Color = GraphicResourceProvider.PreviewBackColor;
            cmdParams.ShowReferenceCross = false;
            // A background thread does not keep the process alive, so pending previews are dropped
            // when the application exits.
            var thread = new Thread(SnapshotCommandThreadProc);
            thread.IsBackground = true;
            thread.Start(cmdParams);            
        }

        /// <summary>
        /// Создание изображения объекта в асинхронном режиме
        /// </summary>
        /// <param name="filePaths">путь к файлам объекта (750, 4500, 200)</param>
        /// <param name="width">Ширина снимку</param>
        /// <param name="height">ВЫсота снимка</param>
        /// <param name="callback">объект callback для изменения картинки</param>
        public void GetMeshSnapshotAsync(string[] filePaths, int width, int height, SnapshotCommandCallback callback)
        {
            // ID and FilePath stay unset here. The thread proc fills both from each element of
            // FilePaths in turn.
            var cmdParams = new SnapshotCommandParameters(SnapshotAction.Snapshot, callback);
            cmdParams.FilePaths = filePaths;
            cmdParams.Width = width;
            cmdParams.Height = height;
            // Vector.Empty replaces an explicit pose for batch and stream previews.
            cmdParams.Position = Vector.Empty;
            cmdParams.Rotation = Vector.Empty;
            cmdParams.InputInt = 0;
            cmdParams.InputDouble = 1;
            cmdParams.CameraPosition = EnumSMCameraPosition.fbl;
            cmdParams.Color = GraphicResourceProvider.PreviewBackColor;
            cmdParams.ShowReferenceCross = false;
            var thread = new Thread(SnapshotCommandThreadProc);
            thread.IsBackground = true;
            thread.Start(cmdParams);
        }

        /// <summary>
        /// Создание изображения объекта в асинхронном режиме
        /// </summary>
        /// <param name="resStream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <param name="callbackID">любой идентификатор (тот, что вы хотите получить в callback)</param>
        /// <param name="width">Ширина снимку</param>
        /// <param name="height">ВЫсота снимка</param>
        /// <param name="callback"></param>
        public void GetMeshSnapshotAsync(CStreamObject resStream, string callbackID, int width, int height, SnapshotCommandCallback callback)
        {
            SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.Snapshot, callback);
            // The ID is passed through untouched, so callers can match results by any key they
            // like.
            cmdParams.ID = callbackID;
            cmdParams.InputStream = resStream;
            
            cmdParams.Width = width;
            cmdParams.Height = height;
            cmdParams.Position = Vector.Empty;
            cmdParams.Rotation = Vector.Empty;
            cmdParams.InputInt = 0;
            cmdParams.InputDouble = 1;
            cmdParams.CameraPosition = EnumSMCameraPosition.fbl;
            cmdParams.Color = GraphicResourceProvider.PreviewBackColor;
            cmdParams.ShowReferenceCross = false;
            var thread = new Thread(SnapshotCommandThreadProc);
            thread.IsBackground = true;
            thread.Start(cmdParams);            
        }

        /// <summary>
        /// Получение количества кадров модели в выбранном потое
        /// </summary>
        /// <param name="path">Имя файла объекта</param>
        /// <returns>Количество кадров</returns>
        public int GetMeshFramesCount(string path)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.FramesCount, null);
                cmdParams.FilePath = path;
                // There is no null check on the path. A null path goes straight to the maker.
                SnapshotCommandFramesCount(cmdParams);
                return cmdParams.IntResult;
            }
            finally
            {
                Monitor.Exit(lockit);
            }            
            
        }

        /// <summary>
        /// Получение единиц измерения модели в выбранном потое
        /// </summary>
        /// <param name="path">Имя файла объекта</param>
        /// <returns>Размерность объекта</returns>
        public UnitType GetUnitType(string path)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.UnitType, null);
                cmdParams.FilePath = path;
                SnapshotCommandUnitType(cmdParams);
                return cmdParams.UnitType;
            }
            finally
            {
                Monitor.Exit(lockit);
            }                        
        }

        /// <summary>
        /// Получение имен файлов зависимостей модели в выбранном потоке
        /// </summary>
        /// <param name="path">путь к основному файлу объекта</param>
        /// <returns>Имена файлов зависимостей объекта</returns>
        public List<string> GetMeshDependencies(string path)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.Dependencies, null);
                cmdParams.FilePath = path;
                SnapshotCommandDependencies(cmdParams);
                // May be null if the maker returns null. The list is the maker's result object,
                // passed through as is.
                return cmdParams.resultStringList;                
            }
            finally
            {
                Monitor.Exit(lockit);
            }
        }

        /// <summary>
        /// Получение габартиных размеров объекта
        /// </summary>
        /// <param name="stream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <param name="scale"></param>
        /// <param name="rotation">Ориентация объекта</param>
        /// <returns>Габаритные размеры объекта</returns>
        public Vector GetMeshSize(CStreamObject stream, double scale, Vector rotation, int frame)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.Size, null);
                cmdParams.InputStream = stream;
                cmdParams.InputDouble = scale;                
                cmdParams.Rotation = (Vector)rotation.Clone();
                cmdParams.InputInt = frame;
                SnapshotCommandSize(cmdParams);
                // The size result travels back in the Position field, not in Size or DoubleResult.
                return cmdParams.Position;
            }
            finally
            {
                Monitor.Exit(lockit);
            }
            
        }

        /// <summary>
        /// Получение габартиных размеров объекта
        /// </summary>
        /// <param name="MinEdge">Минимальные габаритные размеры объекта</param>
        /// <param name="MaxEdge">Максимальные габаритные размеры объекта</param>
        /// <param name="stream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <param name="scale">Scale</param>
        /// <param name="rotation">Ориентация объекта</param>
        /// <param name="frame">Frame</param>
        /// <returns>Result</returns>
        public bool GetBoundingBoxEdges(ref Vector MinEdge, ref Vector MaxEdge, CStreamObject stream, double scale, Vector rotation, int frame)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.GetBoundingBoxEdges, null);
                cmdParams.InputStream = stream;
                cmdParams.InputDouble = scale;
                cmdParams.Rotation = (Vector)rotation.Clone();
                cmdParams.InputInt = frame;
                SnapshotCommandGetBoundingBoxEdges(cmdParams);
                // The edges are ref parameters. They keep whatever the maker leaves in
                // ResultVector1 and ResultVector2, which are null if neither source is set.
                MinEdge = cmdParams.ResultVector1;
                MaxEdge = cmdParams.ResultVector2;
                // False also comes back when neither the path nor the stream is set, because the
                // maker is then never called.
                return cmdParams.BoolResult;
            }
            finally
            {
                Monitor.Exit(lockit);
            }

        }

        /// <summary>
        /// Получение габартиных размеров объекта
        /// </summary>
        /// <param name="MinEdge">Минимальные габаритные размеры объекта</param>
        /// <param name="MaxEdge">Максимальные габаритные размеры объекта</param>
        /// <param name="path"></param>
        /// <param name="scale">Scale</param>
        /// <param name="rotation">Ориентация объекта</param>
        /// <param name="frame">Frame</param>
        /// <returns>Result</returns>
        public bool GetBoundingBoxEdges(ref Vector MinEdge, ref Vector MaxEdge, string path, double scale, Vector rotation, int frame)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.GetBoundingBoxEdges, null);
                cmdParams.FilePath = path;
                cmdParams.InputDouble = scale;
                cmdParams.Rotation = (Vector)rotation.Clone();
                cmdParams.InputInt = frame;
                SnapshotCommandGetBoundingBoxEdges(cmdParams);
                MinEdge = cmdParams.ResultVector1;
                MaxEdge = cmdParams.ResultVector2;
                return cmdParams.BoolResult;
            }
            finally
            {
                Monitor.Exit(lockit);
            }

        }

        /// <summary>
        /// Получение масштаба объекта
        /// </summary>
        /// <param name="stream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <param name="size">Размеры объекта</param>
        /// <param name="rotation">Ориентация объекта</param>
        /// <param name="frame">Кадр, состояние модели в котором нужно отобразить.</param>
        /// <returns>Масштаб объекта</returns>
        public double GetMeshScale(CStreamObject stream, Vector size, Vector rotation, int frame)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.Scale, null);
                cmdParams.InputStream = stream;
                cmdParams.Size = (Vector)size.Clone();
                cmdParams.Rotation = (Vector)rotation.Clone();
                cmdParams.InputInt = frame;
                SnapshotCommandScale(cmdParams);
                // Stays 0 if the stream is null.
                return cmdParams.DoubleResult;
            }
            finally
            {
                Monitor.Exit(lockit);
            }            
        }


        /// <summary>
        /// Получение единиц измерения модели в выбранном потое
        /// </summary>
        /// <param name="stream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <returns>Размерность объекта</returns>
        public UnitType GetMeshUnitType(CStreamObject stream)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.UnitType, null);
                cmdParams.InputStream = stream;
                SnapshotCommandUnitType(cmdParams);
                return cmdParams.UnitType;
            }
            finally
            {
                Monitor.Exit(lockit);
            }                        
        }

        /// <summary>
        /// Получение количества полигонов объекта
        /// </summary>
        /// <param name="stream">Объект, полученный из post2000 с помощью C3DSnapshotMaker.GetObjectStreamFromPost2000</param>
        /// <returns>Количество полигонов объекта</returns>
        public int GetMeshPolygonCount(CStreamObject stream)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.PolygonCount, null);
                cmdParams.InputStream = stream;
                SnapshotCommandPolygonCount(cmdParams);
                return cmdParams.IntResult;
            }
            finally
            {
                Monitor.Exit(lockit);
            }            
        }

        /// <summary>
        /// Получение количества полигонов объекта
        /// </summary>
        /// <param name="path">Путь к файлу объекта</param>
        /// <returns>Количество полигонов объекта</returns>
        public int GetMeshPolygonCount(string path)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.PolygonCount, null);
                cmdParams.FilePath = path;
                SnapshotCommandPolygonCount(cmdParams);
                return cmdParams.IntResult;
            }
            finally
            {
                Monitor.Exit(lockit);
            }            
        }

        /// <summary>
        /// Вспомогательный метод для вычислений
        /// </summary>
        /// <param name="Params">Параметры запроса</param>
        /// <returns>Результат запроса</returns>
        public MultiactionResults Multiaction(MultiactionParams Params)
        {
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                SnapshotCommandParameters cmdParams = new SnapshotCommandParameters(SnapshotAction.Multiaction, null);
                cmdParams.MultiActionParams = Params;
                // Multiaction ignores FilePath and InputStream. It passes its parameter object
                // straight to the maker.
                SnapshotCommandMultiAction(cmdParams);
                return cmdParams.MultiActionResults;
            }
            finally
            {
                Monitor.Exit(lockit);
            }            
        }

        /// <summary>
        /// "Деструктор"
        /// </summary>
        public void Dispose()
        {
            // The maker is nulled after disposal, so a second Dispose does nothing. Later requests
            // would then fail on a null maker. A running worker batch is waited for, and workers
            // that get the lock afterwards skip their work.
            while (!Monitor.TryEnter(lockit))
            {
                Application.DoEvents();
            }
            try
            {
                if (m_snapshotMaker != null)
                {
                    m_snapshotMaker.Dispose();
                    m_snapshotMaker = null;
                }
            }
            finally
            {
                Monitor.Exit(lockit);
            }
        }

        /// <summary>
        /// получение масштаба модели
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandScale(SnapshotCommandParameters parameters)
        {
            // The file path wins over the stream whenever both are set. If neither is set, the
            // result keeps its default.
            if (parameters.FilePath != null)
            {
                parameters.DoubleResult = m_snapshotMaker.GetMeshScale(parameters.FilePath,
                    parameters.Size, parameters.Rotation, parameters.InputInt);
            }
            else
            {
                if (parameters.InputStream != null)
                {
                    parameters.DoubleResult = m_snapshotMaker.GetMeshScale(parameters.InputStream,
                        parameters.Size, parameters.Rotation, parameters.InputInt);
                }
            }
        }

        /// <summary>
        /// получение габаритов модели
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandSize(SnapshotCommandParameters parameters)
        {
            if (parameters.FilePath != null)
            {
                parameters.Position = m_snapshotMaker.GetMeshSize(parameters.FilePath,
                    parameters.InputDouble, parameters.Rotation, parameters.InputInt);
            }
            else
            {
                if (parameters.InputStream != null)
                {
                    parameters.Position = m_snapshotMaker.GetMeshSize(parameters.InputStream,
                        parameters.InputDouble, parameters.Rotation, parameters.InputInt);
                }
            }
        }

        /// <summary>
        /// получение габаритов модели
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandGetBoundingBoxEdges(SnapshotCommandParameters parameters)
        {
            if (parameters.FilePath != null)
            {
                parameters.BoolResult = m_snapshotMaker.GetMeshBoundingBoxEdges(ref parameters.ResultVector1, ref parameters.ResultVector2, parameters.FilePath, parameters.InputDouble, parameters.Rotation, parameters.InputInt);
            }
            else
            {
                if (parameters.InputStream != null)
                {
                    parameters.BoolResult = m_snapshotMaker.GetMeshBoundingBoxEdges(ref parameters.ResultVector1, ref parameters.ResultVector2, parameters.InputStream, parameters.InputDouble, parameters.Rotation, parameters.InputInt);
                }
            }
        }

        /// <summary>
        /// получение снимка
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandSnapshot(SnapshotCommandParameters parameters)
        {
            // The file path takes priority, so in the batch loop each FilePaths entry overrides
            // any InputStream.
            if (parameters.FilePath != null)
            {
                parameters.Bitmap = m_snapshotMaker.MakeMeshSnapshot(parameters.FilePath,  parameters.Position, parameters.Rotation, parameters.Width, parameters.Height, parameters.InputInt, parameters.InputDouble, parameters.CameraPosition, parameters.Color, parameters.ShowReferenceCross);
            }
            else
            {
                if (parameters.InputStream != null)
                {
                    parameters.Bitmap = m_snapshotMaker.MakeMeshSnapshot(parameters.InputStream, parameters.Position, parameters.Rotation, parameters.Width, parameters.Height, parameters.InputInt, parameters.InputDouble, parameters.CameraPosition, parameters.Color, parameters.ShowReferenceCross);
                }
            }
        }

        /// <summary>
        /// получение единиц измерения
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandUnitType(SnapshotCommandParameters parameters)
        {  
            if (parameters.FilePath != null)
            {
                parameters.UnitType = m_snapshotMaker.GetUnitType(parameters.FilePath);
            }
            else
            {
                if (parameters.InputStream != null)
                {
                    parameters.UnitType = m_snapshotMaker.GetUnitType(parameters.InputStream);
                }
            }            
        }

        /// <summary>
        /// получение количества полигонов модели
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandPolygonCount(SnapshotCommandParameters parameters)
        {
            if (parameters.FilePath != null)
            {
                parameters.IntResult = m_snapshotMaker.GetMeshPolygonCount(parameters.FilePath);
            }
            else
            {
                if (parameters.InputStream != null)
                {
                    parameters.IntResult = m_snapshotMaker.GetMeshPolygonCount(parameters.InputStream);
                }
            }            
        }

        /// <summary>
        /// выполнение операции multiaction 
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandMultiAction(SnapshotCommandParameters parameters)
        {
            parameters.MultiActionResults = m_snapshotMaker.Multiaction(parameters.MultiActionParams);
        }

        /// <summary>
        /// получение количества кадров модели
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandFramesCount(SnapshotCommandParameters parameters)
        {
            // Only the file path is used here. Stream input is not supported for frame counts.
            parameters.IntResult = m_snapshotMaker.GetMeshFramesCount(parameters.FilePath);           
        }

        /// <summary>
        /// получения зависимоствей моеди
        /// </summary>
        /// <param name="parameters"></param>
        private void SnapshotCommandDependencies(SnapshotCommandParameters parameters)
        {
            parameters.resultStringList = m_snapshotMaker.GetMeshDependencies(parameters.FilePath);
        }

        /// <summary>
        /// В зависимости от полученной операции вызываетс процесс
        /// </summary>
        public void SnapshotCommandThreadProc(object parameters)
        {
            int i;
            // Any other argument type is ignored silently.
            if (parameters is SnapshotCommandParameters)
            {
                var cmdParams = (SnapshotCommandParameters)parameters;
                var parentForm = CServiceManager.Instance.Parent;
                // Holding the lock across the whole batch keeps synchronous callers out until
                // every file in it has been rendered.
                lock (lockit)
                {
                    if (m_snapshotMaker == null)
                    {
                        return;
                    }
                    switch (cmdParams.Action)
                    {
                        case SnapshotAction.Snapshot:
                            // for multi-snapshots in parallel thread
                            if (cmdParams.FilePaths != null && cmdParams.FilePaths.Length > 0)
                            {
                                for (i = 0; i < cmdParams.FilePaths.Length; i++)
                                {
                                    // The same parameter object is reused for every file. Bitmap,
                                    // FilePath and ID are overwritten on each pass, so a callback
                                    // must copy what it needs before returning.
                                    cmdParams.FilePath = cmdParams.FilePaths[i];
                                    cmdParams.ID = cmdParams.FilePath;
                                    // Rendering is marshalled to the UI thread through the parent
                                    // form. Invoke waits, so the bitmap is set before the callback
                                    // runs.
                                    parentForm.Invoke(new Action(() =>
                                    {
                                        SnapshotCommandSnapshot(cmdParams);
                                    }));
                                    // The callback runs on this worker thread, not the UI thread.
                                    // Touching controls from it needs its own marshalling.
                                    cmdParams.CallBack();
                                }
                            }
                            else
                            {
                                parentForm.Invoke(new Action(() =>
                                {
                                    SnapshotCommandSnapshot(cmdParams);
                                }));
                                cmdParams.CallBack();
                            }
                            break;
                        default:
                            // Only Snapshot is supported on the async path. The exception is
                            // thrown on a worker thread, where nothing catches it.
                            throw new Exception(string.Format("Asynchronous snapshot command not implemented for action '{0}'", cmdParams.Action));
                    }
                }
            }
        }
    }
}
