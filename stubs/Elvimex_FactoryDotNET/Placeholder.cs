namespace Elvimex_FactoryDotNET { }
