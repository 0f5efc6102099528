// Replacement for Krypton: placeholder
