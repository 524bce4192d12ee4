-- Example data for trying the programs (README): a user, a report and the Excel import setting.
INSERT INTO dbUSUARIOS (LOGIN, PASSWORD, NOMBRE, INICIALES) VALUES ('ana', 'secreta', 'Ana', 'ANA');
INSERT INTO dbREPORTES (REPORT_ID, NOMBRE, QUERY) VALUES (1, 'Usuarios',
  'select LOGIN, NOMBRE, INICIALES from dbUSUARIOS where @FILTRO1 is null or LOGIN = @FILTRO1');
INSERT INTO dbCONF_SISTEMA (CLAVE, VALOR) VALUES ('IMPORTEXCEL_BOOK', '1');
