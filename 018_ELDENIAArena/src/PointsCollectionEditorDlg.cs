using System;using System.Collections.Generic;namespace ELDENIA.Arena.UI.Visualization{}
