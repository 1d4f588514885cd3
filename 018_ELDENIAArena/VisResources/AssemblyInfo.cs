// The package's application meshes and textures (what objects look like before the user assigns a graphic): placeholder
// meshes (unit cubes) and blank textures, registered by ID for GraphicResourceProvider.
using ELDENIA.ADK.UI.Registration;

[assembly: MeshResource("VisResources.Meshes.entity.obj", "Entity")]
[assembly: MeshResource("VisResources.Meshes.globalvariable.obj", "GlobalVariable")]
[assembly: MeshResource("VisResources.Meshes.resource.obj", "Resource")]
[assembly: MeshResource("VisResources.Meshes.transporter.obj", "Transporter")]
[assembly: MeshResource("VisResources.Meshes.station.obj", "Station")]
[assembly: MeshResource("VisResources.Meshes.intersection.obj", "Intersection")]
[assembly: MeshResource("VisResources.Meshes.midpoint.obj", "MidPoint")]
[assembly: MeshResource("VisResources.Meshes.camera.obj", "Camera")]
[assembly: MeshResource("VisResources.Meshes.light.obj", "Light")]
[assembly: MeshResource("VisResources.Meshes.static3d.obj", "Static3D")]
[assembly: MeshResource("VisResources.Textures.static2d.png", "Static2D")]
[assembly: MeshResource("VisResources.Meshes.holdingpoint.obj", "HoldingPoint")]
[assembly: MeshResource("VisResources.Meshes.connectorarrow.obj", "ConnectorArrow")]
[assembly: MeshResource("VisResources.Textures.fontcourier.png", "FontCourier")]
[assembly: MeshResource("VisResources.Textures.skyniceday.png", "SkyNiceDay")]
[assembly: MeshResource("VisResources.Textures.skysunset.png", "SkySunSet")]
