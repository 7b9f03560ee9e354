namespace VxPlatesConfigurer
{
    /// <summary>The Helix-6 setup window's model.</summary>
    public interface IHelix6Configurer
    {
        string ImageDirectory { get; set; }
        bool Save();
    }
}
