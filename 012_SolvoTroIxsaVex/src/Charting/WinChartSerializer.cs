/*
 * Produces and reads designer code for the Windows and web chart controls, handing the basic work
 * to the serializer registered for each control's base type. Serialize takes that serializer's
 * output and, when it is a CodeStatementCollection, appends statements in a set order. First come
 * bind statements for every series drawing, one per component that has a field source. Then comes
 * a Chart.ReconcileDataAndRecalcForCodeGen call, and for WebChartSerializer instances a
 * RegenDesignTimeHtml call last. CodeGenSeriesComponent builds each bind statement. Deserialize in
 * both classes only forwards to the base-type serializer and yields null on any exception.
 */
using System;
using System.CodeDom;
using System.ComponentModel.Design.Serialization;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// Codegen for WinChart
    /// </summary>
    public class WinChartSerializer : CodeDomSerializer
    {
        /// <summary>
        /// Resolves the serializer registered for GalriRexChart's base type, so deserialization
        /// follows the stock control path; any failure is swallowed and yields null.
        /// </summary>
        public override object Deserialize(IDesignerSerializationManager manager, 
            object codeDomObject)
        {
            // defer to base class
            object retval = null;

            // If GetSerializer returns null, the Deserialize call throws inside this try, and the
            // empty catch turns that into a null result.
            try
            {
                CodeDomSerializer baseClassSerializer = (CodeDomSerializer)manager.GetSerializer(
                    typeof(GalriRexChart).BaseType, typeof(CodeDomSerializer));
                retval = baseClassSerializer.Deserialize(manager, codeDomObject);
            }
            catch (Exception)
            {
            }
            return retval;
        }

        /// <summary>
        /// Returns whatever the base-type serializer produced, or null if it threw. Statements are
        /// appended only when that result is a CodeStatementCollection; any other result passes
        /// through unchanged.
        /// </summary>
        public override object Serialize(IDesignerSerializationManager manager, 
            object value)
        {
            // This flag picks which base serializer is fetched and which control type value is
            // cast to when its Chart is read.
            bool isWinChart = true;

            // Any value that is not a IxsaVexWebChart is treated as an GalriRexChart and cast to it
            // below.
            if(value is IxsaVexWebChart)
                isWinChart = false;

            CodeDomSerializer codeDomSerializer = null;

            // If the lookup returns null, the Serialize call below throws inside the try and is
            // absorbed, leaving codeObject null.
            if (isWinChart == true)
                codeDomSerializer = (CodeDomSerializer)manager.GetSerializer(
                    typeof(GalriRexChart).BaseType, typeof(CodeDomSerializer));
            else
                codeDomSerializer = (CodeDomSerializer)manager.GetSerializer(
                    typeof(IxsaVexWebChart).BaseType, typeof(CodeDomSerializer));

            object codeObject = null;
            try
            {
                codeObject = codeDomSerializer.Serialize(manager, value);
            }
            catch (Exception)
            {
            }

            // A null or non-statement result skips all the code below and is returned as is.
            if(codeObject is CodeStatementCollection)
            {
                CodeStatementCollection statements = (CodeStatementCollection)codeObject;
                // objRef is the generated-code expression for this control; every appended
                // statement is built on it.
                CodeExpression objRef = SerializeToReferenceExpression(manager, value);

                // now let's do any special graph related activities
                // Chart exports a method for this specific purpose called
                // ReconcileDataAndRecalcForCodeGen. We first need to
                // get the SeriesDrawingCollection. This collection is the interface/base class
                // that has our Get/Set methods for the connections on the 
                // SeriesDrawing class
                SolvoTro.IxsaVex.SeriesData.IConnection conn = null;
                SeriesDrawingCollection sdCollection = null;
                // The two branches read the same members and differ only in the control type that
                // value is cast to.
                if(isWinChart == true)
                {
                    // When Chart is null, no bind statements are emitted, but the
                    // ReconcileDataAndRecalcForCodeGen statement below is still added.
                    if(((GalriRexChart)value).Chart != null)
                    {
                        sdCollection = ((GalriRexChart)value).Chart.SeriesDrawingList;
                        conn = ((GalriRexChart)value).Chart.OleDBConnect.OleDBDataProvider;
                    }
                }
                else // is web chart
                {
                    if(((IxsaVexWebChart)value).Chart != null)
                    {
                        sdCollection = ((IxsaVexWebChart)value).Chart.SeriesDrawingList;
                        conn = ((IxsaVexWebChart)value).Chart.OleDBConnect.OleDBDataProvider;
                    }
                }

                // sdCollection stays null when Chart is null; no bind statements are emitted then.
                for(int i = 0; sdCollection != null && i < sdCollection.Count; i++)
                {
                    // The cast expects every list entry to be a SeriesDrawing. The index i is
                    // written into each generated statement as the GetSeriesDrawing argument.
                    SeriesDrawing sd = (SeriesDrawing)sdCollection[i];
                    SolvoTro.IxsaVex.SeriesData.Series series = sd.GetSeries();
                    CodeStatement stmt = null;
                    // iterate through all of the possible componentTypes
                    // and get the string representation
                    // then call the bind function that matches this chart's 
                    // connection type.
                    // assume there will be an entry for X and Y at least in this series
                    // (some chart types have always required X and Y)
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.X, "X", series, objRef);
                    // Components are tried in a fixed order: X, Y, Z, Angle, Radius, Open, Close,
                    // High, Low; Label is never tried. A component with no field source yields
                    // null and adds nothing, so a series that binds only X and Y adds two
                    // statements.
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Y, "Y", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);

                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Z, "Z", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Angle, "Angle", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Radius, "Radius", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Open, "Open", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Close, "Close", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.High, "High", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                    stmt = CodeGenSeriesComponent(i, SeriesComponent.Low, "Low", series, objRef);
                    if(stmt != null)
                        statements.Add(stmt);
                }

                // One reconcile call follows all bind statements, so in the generated code it runs
                // after every binding.
                CodeExpressionStatement reconcileDataAndRecalcForCodeGen = new 
                    CodeExpressionStatement();
                CodePropertyReferenceExpression chart = new CodePropertyReferenceExpression(
                    objRef, "Chart");
                CodeMethodReferenceExpression methodRef = new CodeMethodReferenceExpression(
                    chart, "ReconcileDataAndRecalcForCodeGen");
                CodeMethodInvokeExpression invokeExpr = new CodeMethodInvokeExpression();
                // The reconcile method is invoked with no arguments.
                invokeExpr.Method = methodRef;

                reconcileDataAndRecalcForCodeGen.Expression = 
                    invokeExpr;
                statements.Add(reconcileDataAndRecalcForCodeGen);

                // This tests the runtime type of the serializer, not of value. A
                // WebChartSerializer therefore adds RegenDesignTimeHtml after the reconcile call,
                // and a plain WinChartSerializer never does.
                if(this is WebChartSerializer)
                {
                    CodeExpressionStatement webchartStmt = new CodeExpressionStatement();
                    // RegenDesignTimeHtml is called on the control reference itself, not on its
                    // Chart property.
                    CodeMethodReferenceExpression methodRef2 = new CodeMethodReferenceExpression(
                        objRef, "RegenDesignTimeHtml");
                    CodeMethodInvokeExpression invokeExpr2 = new CodeMethodInvokeExpression();
                    invokeExpr2.Method = methodRef2;

                    webchartStmt.Expression = invokeExpr2;
                    statements.Add(webchartStmt);
                }
            }

            return codeObject;
        }

        /// <summary>
        /// Builds the statement
        /// control.Chart.SeriesDrawingList.GetSeriesDrawing(index).GetSeries().BindComponent(SeriesComponent.Name,
        /// control.Chart.OleDBConnect.OleDBDataProvider, "source"). For a randomize source it
        /// builds .Randomize(SeriesComponent.Name, 5) instead. It returns null when the component
        /// has no field source. compTypeString is emitted as a field of SeriesComponent, so it must
        /// match a member name.
        /// </summary>
        public CodeStatement CodeGenSeriesComponent(int seriesIndex, 
            SolvoTro.IxsaVex.SeriesData.SeriesComponent compType, string compTypeString, 
            SolvoTro.IxsaVex.SeriesData.Series series, 
            CodeExpression targetObject)
        {
            string fieldSource = series.GetComponentFieldSource(compType);
            // means no entry for this series component
            if(fieldSource == null || fieldSource.Length == 0)
                return null;


            CodePropertyReferenceExpression chart = new CodePropertyReferenceExpression(
                targetObject, "Chart");

            CodePropertyReferenceExpression sdList = new CodePropertyReferenceExpression(
                chart, "SeriesDrawingList");

            CodeMethodReferenceExpression methodRef = new CodeMethodReferenceExpression(
                sdList, "GetSeriesDrawing");

            CodeExpression[] indexExpr = new CodeExpression[1];
            // The index is emitted as a reference named by the number's text, so seriesIndex 2
            // makes the generated code read GetSeriesDrawing(2).
            indexExpr[0] = new CodeVariableReferenceExpression(seriesIndex.ToString());

            CodeMethodInvokeExpression invokeExpr = new CodeMethodInvokeExpression(
                methodRef, indexExpr);

            CodeMethodReferenceExpression getSeriesMethodRef = new CodeMethodReferenceExpression(
                invokeExpr, "GetSeries");
            // GetSeries is invoked with no arguments on the result of GetSeriesDrawing.
            CodeMethodInvokeExpression getSeriesInvokeExpr = new CodeMethodInvokeExpression();
            getSeriesInvokeExpr.Method = getSeriesMethodRef;

            CodeExpressionStatement bindStmt = new 
                            CodeExpressionStatement();
            // special case for randomize
            if(String.Compare("@randomize", fieldSource.ToLower()) == 0)
            {
                // This branch is reached for any casing of "@randomize", because the source is
                // lowercased before the compare. The component is then filled through Randomize
                // instead of being bound to the data provider.
                CodeMethodReferenceExpression rndMethodRef = new CodeMethodReferenceExpression(
                    getSeriesInvokeExpr, "Randomize");

                CodeExpression[] args2 = new CodeExpression[2];

                args2[0] = new CodeFieldReferenceExpression(
                    new CodeTypeReferenceExpression(typeof(SeriesComponent)),
                    compTypeString); 

                // The dataPoints argument is fixed at 5; for example, the Y component yields
                // Randomize(SeriesComponent.Y, 5).
                int dataPoints = 5;
                args2[1] = new CodePrimitiveExpression(dataPoints);

                CodeMethodInvokeExpression rndInvokeExpr = new CodeMethodInvokeExpression(
                    rndMethodRef, args2);

                bindStmt.Expression = rndInvokeExpr;
            }
            else
            {
                CodeMethodReferenceExpression bindMethodRef = new CodeMethodReferenceExpression(
                    getSeriesInvokeExpr, "BindComponent");

                CodeExpression[] args2 = new CodeExpression[3];

                args2[0] = new CodeFieldReferenceExpression(
                    new CodeTypeReferenceExpression(typeof(SeriesComponent)),
                    compTypeString);

                // The provider argument is rebuilt from the control reference in the generated
                // code, not taken from any design-time object.
                CodePropertyReferenceExpression connect = new CodePropertyReferenceExpression(
                    chart, "OleDBConnect");
                CodePropertyReferenceExpression connectProvider = 
                    new CodePropertyReferenceExpression(
                    connect, "OleDBDataProvider");
                args2[1] = connectProvider;

                // The field source text is emitted as a string literal, unchanged and in its
                // original casing.
                args2[2] = new CodePrimitiveExpression(fieldSource);

                CodeMethodInvokeExpression bindInvokeExpr = new CodeMethodInvokeExpression(
                    bindMethodRef, args2);

                bindStmt.Expression = bindInvokeExpr;
            }

            return bindStmt;
        }

    }

    /// <summary>
    /// Codegen for WebChart
    /// </summary>
    public class WebChartSerializer : WinChartSerializer
    {
        /// <summary>
        /// Same as the base Deserialize, but resolves the serializer for IxsaVexWebChart's base
        /// type.
        /// </summary>
        public override object Deserialize(IDesignerSerializationManager manager, 
            object codeDomObject)
        {
            // defer to base class
            object retval = null;

            // Only the looked-up type differs from the base Deserialize. Serialize is inherited,
            // and its type check on this adds the RegenDesignTimeHtml call for this class.
            try
            {
                CodeDomSerializer baseClassSerializer = (CodeDomSerializer)manager.GetSerializer(
                    typeof(IxsaVexWebChart).BaseType, typeof(CodeDomSerializer));
                retval = baseClassSerializer.Deserialize(manager, codeDomObject);
            }
            catch (Exception)
            {
            }
            return retval;
        }


    }
}
