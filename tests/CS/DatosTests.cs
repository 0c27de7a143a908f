/*
 * Integration tests for the branch and failure-reason data classes. Each test inserts a record
 * under a fresh random number and finds its code with a direct query. It then reads the record
 * back through the class's own listing methods, modifies it and deletes it. After every step it
 * counts the matching AUDITORIATABLA flag. The constructor makes sure zone 901 and its city,
 * department and country exist before any test runs, and Escalar runs every helper query on its
 * own connection with positional parameters.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using Xunit;

namespace ServiciosTestsCS
{
    /// <summary>
    /// The branch (SentSucursal) and failure reason (sentTipoCliente) data classes through the SQL Server stand-in with
    /// db/schema.sql and db/seed.sql. A zone with its city, department and country is added once
    /// with the code 901.
    /// </summary>
    public class DatosTests
    {
        /// <summary>
        /// Static, so the seeding check runs at most once per test process even though xUnit builds
        /// a new instance for every test.
        /// </summary>
        static bool preparado;

        public DatosTests()
        {
            if (preparado) return;
            // The COUNT guard also keeps later runs from inserting again when zone 901 is already
            // in the database.
            if (Convert.ToInt32(Escalar("SELECT COUNT(*) FROM ZONA WHERE CODZONA = 901")) == 0)
            {
                // Inserted parent first (country, department, city, zone), each row pointing at
                // the code 901 of the row before it.
                Escalar("INSERT INTO PAIS(CODPAIS, NUMPAIS, DESPAIS, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 'PARAGUAY', 1, 1, GETDATE())");
                Escalar("INSERT INTO DEPARTAMENTO(CODDEPARTAMENTO, NUMDEPARTAMENTO, CODPAIS, DESDEPARTAMENTO, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 901, 'CENTRAL', 1, 1, GETDATE())");
                Escalar("INSERT INTO CIUDAD(CODCIUDAD, NUMCIUDAD, CODDEPARTAMENTO, DESCIUDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 901, 'LUQUE', 1, 1, GETDATE())");
                Escalar("INSERT INTO ZONA(CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 'NORTE', 901, 1, 1, GETDATE())");
            }
            // Set whether or not the inserts ran, so later instances skip even the COUNT query.
            preparado = true;
        }

        static object Escalar(string sql, params object[] valores)
        {
            var sqlc = new SqlConnection();
            var ser = new BD.ABD();
            var tabla = new DataTable();
            ser.Abrir(ref sqlc);
            try
            {
                var cmd = new SqlCommand(sql, sqlc);
                for (int i = 0; i < valores.Length; i++) cmd.Parameters.AddWithValue("@P" + i, valores[i]);
                new SqlDataAdapter(cmd).Fill(tabla);
            }
            finally { ser.Cerrar(ref sqlc); }
            return tabla.Rows.Count == 0 ? null : tabla.Rows[0][0];
        }

        /// <summary>
        /// Random.Next excludes its upper bound, so this yields an eight-digit number from 10000000
        /// to 99999998. The audit counts below expect exactly one match, which holds only while the
        /// number was not drawn in an earlier run.
        /// </summary>
        static string NuevoNumero() => new Random().Next(10000000, 99999999).ToString();

        /// <summary>
        /// marca is spliced into the SQL as a column name; the tests pass ALTA, MODIFICACION or
        /// BAJA.
        /// </summary>
        static int Auditadas(string modulo, string codigo, string marca) =>
            Convert.ToInt32(Escalar("SELECT COUNT(*) FROM AUDITORIATABLA WHERE MODULO = @P0 AND CODIGO = @P1 AND " + marca + " = 1", modulo, codigo));

        [Fact]
        public void Sucursal_SeInsertaModificaYEliminaConSuZona()
        {
            var sucursal = new SentSucursal.Sucursal();
            string numero = NuevoNumero();
            Assert.True(sucursal.Insertar(numero, "SUCURSAL PRUEBA", "901", "RUTA 2", "021 444", 1, 1, "0", "08 A 18"));
            // Insertar returns only a flag, so the generated code is looked up by the random
            // number.
            long cod = Convert.ToInt64(Escalar("SELECT CODSUCURSAL FROM SUCURSAL WHERE NUMSUCURSAL = @P0", numero));
            Assert.Contains(cod, sucursal.DsRecorrerCodigo(1).Rows.Cast<DataRow>().Select(f => Convert.ToInt64(f["CODSUCURSAL"])));
            var fila = sucursal.DsRecorrerDescripcion(cod).Rows[0];
            Assert.Equal("SUCURSAL PRUEBA", fila["DESSUCURSAL"]);
            Assert.Equal("NORTE", fila["DESZONA"]);
            // The "0" passed as parent branch to Insertar is read back as 0.
            Assert.Equal(0L, Convert.ToInt64(fila["CODSUCURSALPERTENECE"]));
            Assert.Equal(1, Auditadas("Sucursal", numero, "ALTA"));

            // No zone is stored as NULL and read back as 0; the parent branch comes with its names.
            Assert.True(sucursal.Modificar(cod, numero, "SUCURSAL NUEVA", null, "RUTA 3", "021 555", 1, 1, "1", ""));
            fila = sucursal.DsRecorrerDescripcion(cod).Rows[0];
            Assert.Equal("SUCURSAL NUEVA", fila["DESSUCURSAL"]);
            Assert.Equal(0L, Convert.ToInt64(fila["CODZONA"]));
            // The parent argument "1" passed to Modificar is expected to resolve to the seed
            // branch named CASA CENTRAL.
            Assert.Equal("CASA CENTRAL", fila["DESSUCURSALPERTENECE"]);
            Assert.Equal(1, Auditadas("Sucursal", numero, "MODIFICACION"));

            var zona = sucursal.Zona(1).Rows.Cast<DataRow>().Single(f => Convert.ToInt64(f["CODIGO"]) == 901);
            // The description joins zone, country, department and city of the 901 chain with " /
            // ".
            Assert.Equal("NORTE / PARAGUAY / CENTRAL / LUQUE", zona["DESCRIPCION"]);

            // Products without stock go with the branch.
            Escalar("INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD) VALUES(1, @P0, 0)", cod);
            Assert.True(sucursal.Eliminar(cod, numero, "SUCURSAL NUEVA", 1, 1));
            Assert.Empty(sucursal.DsRecorrerDescripcion(cod).Rows.Cast<DataRow>());
            // Checks that Eliminar also removed the zero-stock product row written just before it.
            Assert.Equal(0, Convert.ToInt32(Escalar("SELECT COUNT(*) FROM PRODUCTOSUCURSAL WHERE CODSUCURSAL = @P0", cod)));
            Assert.Equal(1, Auditadas("Sucursal", numero, "BAJA"));
        }

        [Fact]
        public void MotivoFalla_SeInsertaModificaYElimina()
        {
            var motivo = new sentTipoCliente.sentMotivoFalla();
            string numero = NuevoNumero();
            Assert.True(motivo.Insertar(numero, "NO ENCIENDE", 1, 1));
            long cod = Convert.ToInt64(Escalar("SELECT CODMOTIVO_FALLA FROM MOTIVO_FALLA WHERE NUMMOTIVO_FALLA = @P0", numero));
            Assert.Contains(cod, motivo.DsRecorrerCodigo(1).Rows.Cast<DataRow>().Select(f => Convert.ToInt64(f["CODMOTIVO_FALLA"])));
            var fila = motivo.DsRecorrerDescripcion(cod).Rows[0];
            Assert.Equal(numero, fila["NUMMOTIVO_FALLA"]);
            Assert.Equal("NO ENCIENDE", fila["DESMOTIVO_FALLA"]);
            // The audit module of this class is recorded with a space, as "Motivo Falla".
            Assert.Equal(1, Auditadas("Motivo Falla", numero, "ALTA"));

            Assert.True(motivo.Modificar(cod, numero, "NO CARGA", 1, 1));
            Assert.Equal("NO CARGA", motivo.DsRecorrerDescripcion(cod).Rows[0]["DESMOTIVO_FALLA"]);
            Assert.Equal(1, Auditadas("Motivo Falla", numero, "MODIFICACION"));

            Assert.True(motivo.Eliminar(cod, numero, "NO CARGA", 1, 1));
            Assert.Empty(motivo.DsRecorrerDescripcion(cod).Rows.Cast<DataRow>());
            Assert.Equal(1, Auditadas("Motivo Falla", numero, "BAJA"));
        }
    }
}
