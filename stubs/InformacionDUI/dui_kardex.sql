-- The DUI web service stand-in's own table: the records the English department
-- (DUI) would report, one row per student, subject and exam. InformacionDUI.ClassDUI
-- reads it; tests and tries fill it. Loaded after src/db.
CREATE TABLE dui_kardex (
  id INT AUTO_INCREMENT PRIMARY KEY,
  cve_unica INT NOT NULL,
  nombre VARCHAR(120) NULL,
  cve_mat VARCHAR(6),
  cve_gpo VARCHAR(3),
  cic_esc VARCHAR(5),
  per_imp VARCHAR(2),
  calif_fin VARCHAR(4),
  tipo_exam VARCHAR(3),
  cve_salon VARCHAR(10),
  edo_mat VARCHAR(1),
  fecha_acta DATETIME,
  num_acta VARCHAR(6),
  oportunid VARCHAR(2),
  rpe_sinod VARCHAR(6)
);
